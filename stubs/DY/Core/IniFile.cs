// Stand-in for the DY.Core library's INI file: reads and writes "[section]" / "key=value" text files.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace DY.Core.Configs
{
    public class IniFile
    {
        private readonly string _Path;

        public IniFile(string path)
        {
            _Path = path;
        }

        /// <summary>Leaves value as it is when the section or key is missing.</summary>
        public bool ReadValue(string section, string key, ref string value)
        {
            List<string> lines = ReadLines();
            int index = FindKey(lines, section, key);
            if (index < 0)
            {
                return false;
            }
            string line = lines[index];
            value = line.Substring(line.IndexOf('=') + 1).Trim();
            return true;
        }

        public bool WriteValue(string section, string key, string value)
        {
            List<string> lines = ReadLines();
            int index = FindKey(lines, section, key);
            if (index >= 0)
            {
                lines[index] = key + "=" + value;
            }
            else
            {
                int sectionIndex = lines.FindIndex(l => IsSection(l, section));
                if (sectionIndex < 0)
                {
                    lines.Add("[" + section + "]");
                    lines.Add(key + "=" + value);
                }
                else
                {
                    int end = sectionIndex + 1;
                    while (end < lines.Count && !lines[end].TrimStart().StartsWith("["))
                    {
                        end++;
                    }
                    lines.Insert(end, key + "=" + value);
                }
            }
            try
            {
                string dir = Path.GetDirectoryName(Path.GetFullPath(_Path));
                Directory.CreateDirectory(dir);
                File.WriteAllLines(_Path, lines.ToArray(), Encoding.UTF8);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private List<string> ReadLines()
        {
            return File.Exists(_Path) ? new List<string>(File.ReadAllLines(_Path, Encoding.UTF8)) : new List<string>();
        }

        private static bool IsSection(string line, string section)
        {
            return string.Equals(line.Trim(), "[" + section + "]", StringComparison.OrdinalIgnoreCase);
        }

        private static int FindKey(List<string> lines, string section, string key)
        {
            bool inSection = false;
            for (int i = 0; i < lines.Count; i++)
            {
                string line = lines[i].Trim();
                if (line.StartsWith("["))
                {
                    inSection = IsSection(line, section);
                }
                else if (inSection)
                {
                    int eq = line.IndexOf('=');
                    if (eq > 0 && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    {
                        return i;
                    }
                }
            }
            return -1;
        }
    }
}
