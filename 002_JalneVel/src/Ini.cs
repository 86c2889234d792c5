using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace JalneVel
{
    /// <summary>
    /// The one settings file that every part shares: [group] sections of key=value lines in UTF-8.
    /// CR, LF, TAB and backslash in values are written as \r, \n, \t and \\ so a value stays on one line.
    /// </summary>
    public class Ini
    {
        private static readonly object gate = new object();

        internal static string FilePath
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JalneVel", "JalneVel.ini"); }
        }

        /// <summary>
        /// The value of sItem in sGroup, or sDefault as text when the key is missing or empty.
        /// The last two arguments are always empty in the callers.
        /// </summary>
        public static string Gets(string sGroup, string sItem, object sDefault, string sFile = "", string sKey = "")
        {
            string value;
            lock (gate)
            {
                var all = Read();
                Dictionary<string, string> group;
                if (!all.TryGetValue(sGroup, out group) || !group.TryGetValue(sItem, out value))
                    value = null;
            }
            return string.IsNullOrEmpty(value) ? Convert.ToString(sDefault) : value;
        }

        /// <summary>Stores sValue as text under sItem in sGroup and writes the file at once.</summary>
        public static void Sets(string sGroup, string sItem, object sValue, string sFile = "", bool bSave = true)
        {
            lock (gate)
            {
                var all = Read();
                Dictionary<string, string> group;
                if (!all.TryGetValue(sGroup, out group))
                    all[sGroup] = group = new Dictionary<string, string>();
                group[sItem] = Convert.ToString(sValue);
                Write(all);
            }
        }

        private static Dictionary<string, Dictionary<string, string>> Read()
        {
            var all = new Dictionary<string, Dictionary<string, string>>();
            if (!File.Exists(FilePath))
                return all;
            Dictionary<string, string> group = null;
            foreach (var line in File.ReadAllLines(FilePath, Encoding.UTF8))
            {
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    var name = Unescape(line.Substring(1, line.Length - 2));
                    if (!all.TryGetValue(name, out group))
                        all[name] = group = new Dictionary<string, string>();
                }
                else if (group != null && line.IndexOf('=') > 0)
                {
                    var i = line.IndexOf('=');
                    group[Unescape(line.Substring(0, i))] = Unescape(line.Substring(i + 1));
                }
            }
            return all;
        }

        private static void Write(Dictionary<string, Dictionary<string, string>> all)
        {
            var text = new StringBuilder();
            foreach (var group in all)
            {
                text.Append('[').Append(Escape(group.Key)).Append("]\n");
                foreach (var item in group.Value)
                    text.Append(Escape(item.Key)).Append('=').Append(Escape(item.Value)).Append('\n');
            }
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            File.WriteAllText(FilePath, text.ToString(), new UTF8Encoding(false));
        }

        private static string Escape(string s)
        {
            return s.Replace("\\", "\\\\").Replace("\r", "\\r").Replace("\n", "\\n").Replace("\t", "\\t");
        }

        private static string Unescape(string s)
        {
            var text = new StringBuilder();
            for (var i = 0; i < s.Length; i++)
            {
                if (s[i] != '\\' || i + 1 == s.Length)
                {
                    text.Append(s[i]);
                    continue;
                }
                var c = s[++i];
                text.Append(c == 'r' ? '\r' : c == 'n' ? '\n' : c == 't' ? '\t' : c);
            }
            return text.ToString();
        }
    }
}
