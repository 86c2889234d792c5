// Part of a stand-in for the Office interop assemblies, written from this project's callers.

using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>The worksheets of a workbook, in tab order. Sheets are counted from 1.</summary>
    public sealed class Sheets : IEnumerable
    {
        private readonly Workbook workbook;
        private readonly List<Worksheet> sheets = new List<Worksheet>();
        private int lastNumber;

        internal Sheets(Workbook workbook)
        {
            this.workbook = workbook;
        }

        public int Count
        {
            get { return sheets.Count; }
        }

        /// <summary>The sheet with a name (ignoring case) or at a position counted from 1.</summary>
        public Worksheet this[object Index]
        {
            get
            {
                var name = Index as string;
                if (name != null)
                {
                    Worksheet found = Find(name);
                    if (found == null)
                    {
                        throw new ArgumentException("There is no sheet named '" + name + "'.", "Index");
                    }
                    return found;
                }
                int position = CellValues.ToInt(Index, "Index");
                if (position < 1 || position > sheets.Count)
                {
                    throw new ArgumentOutOfRangeException("Index", "There is no sheet " + position + ".");
                }
                return sheets[position - 1];
            }
        }

        /// <summary>
        /// Adds empty worksheets named "Sheet" and a number, before or after a given sheet, or
        /// before the active sheet when neither is given. The last one added becomes active and
        /// is returned.
        /// </summary>
        /// <param name="Count">How many to add; 1 when missing.</param>
        /// <param name="Type">Accepted and ignored: every sheet is a worksheet.</param>
        public Worksheet Add([Optional] object Before, [Optional] object After, [Optional] object Count, [Optional] object Type)
        {
            int count = CellValues.IsMissing(Count) ? 1 : CellValues.ToInt(Count, "Count");
            if (count < 1)
            {
                throw new ArgumentOutOfRangeException("Count");
            }
            int index = InsertionIndex(Before, After);
            Worksheet added = null;
            for (int i = 0; i < count; i++)
            {
                added = new Worksheet(workbook, NewName(), new CellStore());
                Insert(index + i, added);
            }
            added.Activate();
            return added;
        }

        public IEnumerator GetEnumerator()
        {
            return sheets.ToArray().GetEnumerator();
        }

        internal Worksheet Find(string name)
        {
            return sheets.Find(sheet => string.Equals(sheet.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        internal void Insert(int index, Worksheet sheet)
        {
            sheets.Insert(index, sheet);
        }

        /// <summary>The position a new sheet goes to, from 0, for the Before and After arguments.</summary>
        internal int InsertionIndex(object before, object after)
        {
            if (!CellValues.IsMissing(before))
            {
                return IndexOf(before, "Before");
            }
            if (!CellValues.IsMissing(after))
            {
                return IndexOf(after, "After") + 1;
            }
            int active = sheets.IndexOf(workbook.ActiveSheet);
            return active < 0 ? sheets.Count : active;
        }

        private int IndexOf(object sheet, string parameter)
        {
            int index = sheets.IndexOf(sheet as Worksheet);
            if (index < 0)
            {
                throw new ArgumentException("The sheet does not belong to this workbook.", parameter);
            }
            return index;
        }

        /// <summary>"Sheet" and the next number not used yet.</summary>
        internal string NewName()
        {
            string name;
            do
            {
                lastNumber++;
                name = "Sheet" + lastNumber.ToString(CultureInfo.InvariantCulture);
            }
            while (Find(name) != null);
            return name;
        }

        /// <summary>The name for a copy of a sheet: "Name (2)", or the next free number.</summary>
        internal string CopyName(string name)
        {
            for (int number = 2; ; number++)
            {
                string candidate = name + " (" + number.ToString(CultureInfo.InvariantCulture) + ")";
                if (candidate.Length > 31)
                {
                    candidate = name.Substring(0, Math.Max(0, 31 - (candidate.Length - name.Length))) + candidate.Substring(name.Length);
                }
                if (Find(candidate) == null)
                {
                    return candidate;
                }
            }
        }

        /// <summary>Throws when a name cannot be given to a sheet.</summary>
        internal void CheckName(string name, Worksheet renamed)
        {
            if (string.IsNullOrEmpty(name) || name.Length > 31 || name.IndexOfAny(new[] { ':', '\\', '/', '?', '*', '[', ']' }) >= 0)
            {
                throw new ArgumentException("'" + name + "' is not a valid sheet name.", "value");
            }
            Worksheet other = Find(name);
            if (other != null && other != renamed)
            {
                throw new ArgumentException("A sheet named '" + name + "' already exists.", "value");
            }
        }
    }
}
