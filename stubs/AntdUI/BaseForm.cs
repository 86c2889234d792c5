// Part of a stand-in for the AntdUI package, written from how 003_RalmeRia uses it.

using System.Windows.Forms;

namespace AntdUI
{
    /// <summary>Base form of the package; the callers set only ordinary Form properties on it.</summary>
    public class BaseForm : Form
    {
    }
}
