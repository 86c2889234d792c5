using System.IO;

namespace JalneVel
{
    public class Info
    {
        /// <summary>The install folder (where this library lies), ending with a separator.</summary>
        public static readonly string AppPath = Path.GetDirectoryName(typeof(Info).Assembly.Location) + Path.DirectorySeparatorChar;

        /// <summary>The version tag that host names, addresses and the user agent carry.</summary>
        public static readonly string AppV = "v" + typeof(Info).Assembly.GetName().Version.Major;

        public static readonly string UserAgent = "Mozilla/5.0 (Windows NT 10.0; Win64; x64) JalneVel/" + AppV;
    }
}
