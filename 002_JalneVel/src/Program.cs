using System;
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
