using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace JalneVel
{
    public class Win32
    {
        private const int GCL_STYLE = -26;
        private const int CS_DROPSHADOW = 0x20000;

        [DllImport("user32", EntryPoint = "FindWindowW", CharSet = CharSet.Unicode)]
        private static extern IntPtr NativeFindWindow(string lpClassName, string lpWindowName);

        [DllImport("user32", EntryPoint = "SetParent")]
        private static extern IntPtr NativeSetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        [DllImport("user32", EntryPoint = "GetClassLongW")]
        private static extern int GetClassLong(IntPtr hWnd, int nIndex);

        [DllImport("user32", EntryPoint = "SetClassLongW")]
        private static extern int SetClassLong(IntPtr hWnd, int nIndex, int dwNewLong);

        /// <summary>Gives the program's windows their look: a drop shadow under the window.</summary>
        public static void ApplyCustomWindowStyle(IntPtr hWnd)
        {
            try
            {
                SetClassLong(hWnd, GCL_STYLE, GetClassLong(hWnd, GCL_STYLE) | CS_DROPSHADOW);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                // No user32 here (Mono off Windows): window classes have no shadow style, so the window stays as it is.
            }
        }

        /// <summary>The top-level window of this class name and title (either may be null for any), or IntPtr.Zero.</summary>
        public static IntPtr FindWindow(string lpClassName, string lpWindowName)
        {
            try
            {
                return NativeFindWindow(lpClassName, lpWindowName);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                // No user32 here (Mono off Windows): only this program's own forms can be found, by type name and title.
                foreach (Form form in Application.OpenForms)
                {
                    if ((lpClassName == null || form.GetType().Name == lpClassName) && (lpWindowName == null || form.Text == lpWindowName))
                        return form.Handle;
                }
                return IntPtr.Zero;
            }
        }

        /// <summary>Makes hWndChild a child window of hWndNewParent; gives the previous parent, or IntPtr.Zero.</summary>
        public static IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent)
        {
            try
            {
                return NativeSetParent(hWndChild, hWndNewParent);
            }
            catch (Exception ex) when (ex is DllNotFoundException || ex is EntryPointNotFoundException)
            {
                // No user32 here (Mono off Windows): only this program's own controls can be re-parented, as WinForms controls.
                var child = Control.FromHandle(hWndChild);
                if (child == null)
                    return IntPtr.Zero;
                var old = child.Parent == null ? IntPtr.Zero : child.Parent.Handle;
                if (child is Form)
                    ((Form)child).TopLevel = false;
                child.Parent = Control.FromHandle(hWndNewParent);
                return old;
            }
        }
    }
}
