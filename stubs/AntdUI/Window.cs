// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System.Drawing;
using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>
    /// A borderless form: its title bar is a WindowBar placed by the designer.
    /// </summary>
    public class Window : BaseForm
    {
        public Window()
        {
            FormBorderStyle = FormBorderStyle.None;
        }

        /// <summary>Whether the user may resize the window; kept for the designer, Mono does not resize a borderless window by its edges.</summary>
        public bool Resizable { get; set; } = true;

        /// <summary>Colour mode; Light gives a white background.</summary>
        public TAMode? Mode
        {
            get => mode;
            set
            {
                mode = value;
                if (value == TAMode.Light)
                {
                    BackColor = Color.White;
                }
            }
        }

        private TAMode? mode;
    }
}
