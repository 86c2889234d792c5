using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Reflection;

namespace JalneVel
{
    public class Program
    {
        /// <summary>The running program's file name without extension; it names its section in the settings.</summary>
        public static string ExeName
        {
            get { return Path.GetFileNameWithoutExtension((Assembly.GetEntryAssembly() ?? typeof(Program).Assembly).Location); }
        }

        /// <summary>
        /// True when another process shows a main window with this title. Mono gives no window titles
        /// of other processes on Linux, so there it is always false.
        /// </summary>
        public static bool IsProgramRunningByTitle(string title)
        {
            return Find(title) != null;
        }

        /// <summary>Ends the other process whose main window has this title, if one runs.</summary>
        public static void ExitSoft(string title)
        {
            var p = Find(title);
            if (p != null)
                p.Kill();
        }

        /// <summary>
        /// Starts file with args through the shell: a program, a document or an address. A file of that name in the
        /// install folder comes first. A file that cannot be started is logged and shown to the user.
        /// </summary>
        public static void CallSoft(string file, string args)
        {
            var local = Path.Combine(Info.AppPath, file);
            try
            {
                Process.Start(new ProcessStartInfo(File.Exists(local) ? local : file, args) { UseShellExecute = true });
            }
            catch (Win32Exception ex)
            {
                Log.Err(ex, true);
            }
        }

        private static Process Find(string title)
        {
            var self = Process.GetCurrentProcess().Id;
            foreach (var p in Process.GetProcesses())
            {
                if (p.Id != self && string.Equals(p.MainWindowTitle, title, StringComparison.Ordinal))
                    return p;
            }
            return null;
        }
    }
}
