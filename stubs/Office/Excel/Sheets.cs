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

        /// <summary>The sheet at a position counted from 1.</summary>
        public Worksheet this[object Index]
        {
            get { return sheets[Convert.ToInt32(Index, CultureInfo.InvariantCulture) - 1]; }
        }

        /// <summary>
        /// Adds an empty worksheet named "Sheet" and a number, after a given sheet, or before the
        /// active sheet when none is given. It becomes active and is returned.
        /// </summary>
        public Worksheet Add([Optional] object After)
        {
            var added = new Worksheet(workbook, NewName(), new CellStore());
            Insert(InsertionIndex(After), added);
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

        /// <summary>The position a new sheet goes to, from 0, for the After argument.</summary>
        internal int InsertionIndex(object after)
        {
            if (!CellValues.IsMissing(after))
            {
                return sheets.IndexOf((Worksheet)after) + 1;
            }
            return sheets.IndexOf(workbook.ActiveSheet);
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
