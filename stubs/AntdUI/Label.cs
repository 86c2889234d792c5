// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System.Drawing;

namespace AntdUI
{
    /// <summary>A text label with a transparent background, text centred vertically by default.</summary>
    public class Label : System.Windows.Forms.Label
    {
        public Label()
        {
            BackColor = Color.Transparent;
            TextAlign = ContentAlignment.MiddleLeft;
        }
    }
}
