// Stands in for the maker's MSlLib library (not in the tree): Ini.IniFile reads and writes INI
// files in managed code (section and key names match case-insensitively, as on Windows).
using System;
using System.Collections.Generic;
using System.IO;

namespace MSlLib.MSlLib.Ini
{
    public class IniFile
    {
        public string path;

        public IniFile(string INIPath)
        {
            path = INIPath;
        }

        /// <summary>
        /// The value of key in section, trimmed; def when the file, section or key is missing.
        /// </summary>
        public string IniReadValue(string Section, string Key, string def = "")
        {
            if (!File.Exists(path))
                return def;
            string[] lines = File.ReadAllLines(path);
            int at = FindKey(lines, Section, Key);
            if (at < 0)
                return def;
            return lines[at].Substring(lines[at].IndexOf('=') + 1).Trim();
        }

        /// <summary>
        /// Sets key in section (keeping the key's spelling in the file), adding the section or key
        /// when missing and creating the file.
        /// </summary>
        public void IniWriteValue(string Section, string Key, string Value)
        {
            List<string> lines = new List<string>();
            if (File.Exists(path))
                lines.AddRange(File.ReadAllLines(path));
            string entry = Key + "=" + Value;
            int at = FindKey(lines.ToArray(), Section, Key);
            if (at >= 0)
                lines[at] = lines[at].Substring(0, lines[at].IndexOf('=')).Trim() + "=" + Value;
            else
            {
                int sec = FindSection(lines.ToArray(), Section);
                if (sec < 0)
                {
                    lines.Add("[" + Section + "]");
                    lines.Add(entry);
                }
                else
                {
                    int end = sec + 1;
                    while (end < lines.Count && !lines[end].TrimStart().StartsWith("["))
                        end++;
                    lines.Insert(end, entry);
                }
            }
            File.WriteAllLines(path, lines.ToArray());
        }

        private static int FindSection(string[] lines, string section)
        {
            for (int i = 0; i < lines.Length; i++)
            {
                string t = lines[i].Trim();
                if (t.StartsWith("[") && t.EndsWith("]") &&
                    string.Equals(t.Substring(1, t.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase))
                    return i;
            }
            return -1;
        }

        private static int FindKey(string[] lines, string section, string key)
        {
            int sec = FindSection(lines, section);
            if (sec < 0)
                return -1;
            for (int i = sec + 1; i < lines.Length; i++)
            {
                string t = lines[i].Trim();
                if (t.StartsWith("["))
                    break;
                int eq = t.IndexOf('=');
                if (eq > 0 && !t.StartsWith(";") &&
                    string.Equals(t.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    return i;
            }
            return -1;
        }
    }
}
