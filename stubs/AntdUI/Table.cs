// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>
    /// A data table built on a DataGridView. Columns describes the columns and DataSource holds
    /// the row objects; assigning DataSource again (even the same list) shows its current rows.
    /// Cells are read-only unless EditMode is set. Rows are numbered from 1 (row 0 is the
    /// header) and columns from 0.
    /// </summary>
    public class Table : Control
    {
        private readonly DataGridView grid = new DataGridView();
        private readonly BindingSource binding = new BindingSource();
        private ColumnCollection columns = new ColumnCollection();
        private TEditMode? editMode;
        private Point? pendingEdit;

        public Table()
        {
            grid.Dock = DockStyle.Fill;
            grid.AutoGenerateColumns = false;
            grid.AllowUserToAddRows = false;
            grid.AllowUserToDeleteRows = false;
            grid.RowHeadersVisible = false;
            grid.BackgroundColor = Color.White;
            grid.BorderStyle = BorderStyle.None;
            grid.EditMode = DataGridViewEditMode.EditOnEnter;
            grid.DataSource = binding;
            grid.CellFormatting += FormatCell;
            grid.CellContentClick += ToggleSwitch;
            grid.DataBindingComplete += (s, e) => TryPendingEdit();
            grid.HandleCreated += (s, e) => grid.BeginInvoke(new Action(TryPendingEdit));
            Controls.Add(grid);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) binding.Dispose();
            base.Dispose(disposing);
        }

        public ColumnCollection Columns
        {
            get => columns;
            set
            {
                columns = value ?? new ColumnCollection();
                grid.Columns.Clear();
                foreach (Column column in columns)
                {
                    DataGridViewColumn view = column is ColumnSwitch ? new DataGridViewCheckBoxColumn() : (DataGridViewColumn)new DataGridViewTextBoxColumn();
                    view.DataPropertyName = column.Key;
                    view.HeaderText = column.Title;
                    view.Tag = column;
                    view.Width = column.Width;
                    if (column.Align == ColumnAlign.Right)
                    {
                        view.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                        view.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
                    }
                    grid.Columns.Add(view);
                }
                ApplyEditMode();
            }
        }

        public object DataSource
        {
            set
            {
                binding.DataSource = value;
                binding.ResetBindings(false);
            }
        }

        /// <summary>Click lets the user edit a cell by clicking it; null keeps the table read-only.</summary>
        public TEditMode? EditMode
        {
            get => editMode;
            set
            {
                editMode = value;
                ApplyEditMode();
            }
        }

        /// <summary>
        /// Opens the editor of one cell: row from 1, column from 0. Only one cell edits at a
        /// time, so the last call wins. If the rows are not shown yet, this waits until they are.
        /// </summary>
        public void EnterEditMode(int row, int column)
        {
            pendingEdit = new Point(column, row);
            TryPendingEdit();
        }

        private void TryPendingEdit()
        {
            if (pendingEdit == null || !grid.IsHandleCreated) return;
            int row = pendingEdit.Value.Y - 1, column = pendingEdit.Value.X;
            if (row < 0 || row >= grid.Rows.Count || column < 0 || column >= grid.Columns.Count) return;
            pendingEdit = null;
            grid.CurrentCell = grid.Rows[row].Cells[column];
            grid.BeginEdit(true);
        }

        /// <summary>Switch columns stay read-only: ToggleSwitch changes them through Call.</summary>
        private void ApplyEditMode()
        {
            foreach (DataGridViewColumn view in grid.Columns)
            {
                view.ReadOnly = editMode == null || view.Tag is ColumnSwitch;
            }
        }

        private void FormatCell(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.Value is CellLink[] links)
            {
                e.Value = string.Join("  ", links.Select(link => link.Text));
                e.FormattingApplied = true;
            }
        }

        private async void ToggleSwitch(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || !(grid.Columns[e.ColumnIndex].Tag is ColumnSwitch column)) return;
            object record = grid.Rows[e.RowIndex].DataBoundItem;
            PropertyDescriptor property = record == null ? null : TypeDescriptor.GetProperties(record)[column.Key];
            if (property == null) return;
            bool value = !(property.GetValue(record) is bool current && current);
            if (column.Call != null)
            {
                int row = e.RowIndex + 1, col = e.ColumnIndex;
                value = await Task.Run(() => column.Call(value, record, row, col));
            }
            property.SetValue(record, value);
            grid.Invalidate();
        }
    }
}
