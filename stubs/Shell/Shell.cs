// Stand-in for the Windows shell's automation object, which the add-in makes late-bound with
// CreateObject("Shell.Application") (ToImage2.vb): only its folder picker, shown as a folder dialog.
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Shell32
{
    [ProgId("Shell.Application")]
    public class Shell
    {
        /// <summary>Asks the user for a folder with Title as the prompt; null when the user cancels.</summary>
        /// <param name="Hwnd">The owner window's handle: accepted and ignored.</param>
        /// <param name="Options">Accepted and ignored.</param>
        /// <param name="RootFolder">Accepted and ignored: the dialog starts at the desktop.</param>
        public Folder BrowseForFolder(int Hwnd, string Title, int Options, object RootFolder)
        {
            using (var dialog = new FolderBrowserDialog { Description = Title })
            {
                return dialog.ShowDialog() == DialogResult.OK ? new Folder(dialog.SelectedPath) : null;
            }
        }
    }

    /// <summary>A folder of the file system.</summary>
    public class Folder
    {
        internal Folder(string path)
        {
            Self = new FolderItem(path);
        }

        /// <summary>The folder as an item, which gives its path.</summary>
        public FolderItem Self { get; private set; }
    }

    public class FolderItem
    {
        internal FolderItem(string path)
        {
            Path = path;
        }

        public string Path { get; private set; }
    }
}
