using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;

namespace JalneVel
{
    /// <summary>Temporary files of the program.</summary>
    public class BKFile
    {
        /// <summary>The program's own temporary folder (created if missing), ending with a separator.</summary>
        public static string CreateTempDir()
        {
            var dir = Path.Combine(Path.GetTempPath(), "JalneVel") + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>
        /// Creates an empty file with a name of its own ending in name, in the system's temporary folder or its
        /// sub folder subDir, and gives its path.
        /// </summary>
        public static string CreateSystemTempFile(string name, string subDir = "")
        {
            var dir = Path.Combine(Path.GetTempPath(), subDir ?? string.Empty);
            Directory.CreateDirectory(dir);
            var path = Path.Combine(dir, Guid.NewGuid().ToString("N") + "_" + name);
            File.Create(path).Dispose();
            return path;
        }

        /// <summary>Writes the WebP image at path as a PNG beside it and gives the PNG's path.</summary>
        public static string Webp2Png(string path)
        {
            var png = Path.ChangeExtension(path, ".png");
            using (var image = SixLabors.ImageSharp.Image.Load(path))
                SixLabors.ImageSharp.ImageExtensions.SaveAsPng(image, png);
            return png;
        }

        /// <summary>Saves the image of a data address ("data:image/…;base64,…") as a PNG in CreateTempDir and gives its path.</summary>
        public static string Base642Image(string dataUrl)
        {
            var path = CreateTempDir() + Guid.NewGuid().ToString("N") + ".png";
            var bytes = Convert.FromBase64String(dataUrl.Substring(dataUrl.IndexOf(',') + 1));
            using (var stream = new MemoryStream(bytes))
            using (var image = Image.FromStream(stream))
                image.Save(path, ImageFormat.Png);
            return path;
        }

        /// <summary>Saves SVG markup as a .svg file (UTF-8) in CreateTempDir and gives its path.</summary>
        public static string SvgSave(string svg)
        {
            var path = CreateTempDir() + Guid.NewGuid().ToString("N") + ".svg";
            File.WriteAllText(path, svg, new UTF8Encoding(false));
            return path;
        }
    }
}
