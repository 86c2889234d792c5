// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

namespace AntdUI
{
    /// <summary>A clickable item shown inside a table cell; a cell holding an array of them lists their Text.</summary>
    public abstract class CellLink
    {
        protected CellLink(string text)
        {
            Text = text;
        }

        public string Text { get; }
    }

    /// <summary>A cell link of a button; the table shows its Text, not its id or type.</summary>
    public class CellButton : CellLink
    {
        public CellButton(string id, string text, TTypeMini type) : base(text)
        {
        }
    }
}
