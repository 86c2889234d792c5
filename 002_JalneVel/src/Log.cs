using System;
using System.IO;
using System.Text;
using System.Threading;

namespace JalneVel
{
    /// <summary>Error log beside the settings file; callers on any thread are never held up.</summary>
    public class Log
    {
        private static readonly object gate = new object();

        private static string FilePath
        {
            get { return Path.Combine(Path.GetDirectoryName(Ini.FilePath), "Log.txt"); }
        }

        /// <summary>Appends e (an Exception or a message) to the log on a pool thread; with notify the user sees a notice.</summary>
        public static void Err(object e, bool notify = true)
        {
            var line = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "\t" + Convert.ToString(e) + Environment.NewLine;
            if (notify)
                CToast.Err(Convert.ToString(e is System.Exception ? ((System.Exception)e).Message : e));
            ThreadPool.QueueUserWorkItem(_ =>
            {
                try
                {
                    lock (gate)
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
                        File.AppendAllText(FilePath, line, Encoding.UTF8);
                    }
                }
                catch (IOException)
                {
                    // A log that cannot be written is not worth failing the caller for.
                }
            });
        }
    }
}
