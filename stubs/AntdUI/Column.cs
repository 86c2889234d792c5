// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System;
using System.Collections.Generic;

namespace AntdUI
{
    /// <summary>A table column showing the property named Key of each row under the heading Title.</summary>
    public class Column
    {
        public Column(string key, string title)
        {
            Key = key;
            Title = title;
        }

        public string Key { get; }

        public string Title { get; }

        /// <summary>Width in pixels.</summary>
        public int Width { get; set; }

        public ColumnAlign? Align { get; set; }
    }

    /// <summary>
    /// A column that shows a boolean property as a switch. Clicking it asks Call, with the new
    /// value, the row object, the row number (from 1) and the column index (from 0), for the
    /// value to store; Call runs off the UI thread. Without Call the new value is stored.
    /// </summary>
    public class ColumnSwitch : Column
    {
        public ColumnSwitch(string key, string title, ColumnAlign align) : base(key, title)
        {
            Align = align;
        }

        public Func<bool, object, int, int, bool> Call { get; set; }
    }

    /// <summary>The columns of a Table, in display order.</summary>
    public class ColumnCollection : List<Column>
    {
    }
}
