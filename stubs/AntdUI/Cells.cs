// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

namespace AntdUI
{
    /// <summary>A clickable item shown inside a table cell; a cell holding an array of them lists their Text.</summary>
    public abstract class CellLink
    {
        protected CellLink(string id, string text)
        {
            Id = id;
            Text = text;
        }

        public string Id { get; }

        public string Text { get; }
    }

    /// <summary>A cell link drawn as a button of the given Type.</summary>
    public class CellButton : CellLink
    {
        public CellButton(string id, string text, TTypeMini type) : base(id, text)
        {
            Type = type;
        }

        public TTypeMini Type { get; }
    }
}
