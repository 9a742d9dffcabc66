// Stand-in for the third-party INI file reader and writer (Org.Mentalis.Files.IniReader), which the
// cross-section book and quantity reports compiled into their own namespace: sections of
// "key=value" lines in a text file; reading a missing file, section or key gives the default;
// each write updates the file at once.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace Report.Org.Mentalis.Files
{
	public class IniReader
	{
		private readonly string fileName;

		public IniReader(string file)
		{
			fileName = file;
		}

		private List<string> Lines()
		{
			return File.Exists(fileName) ? File.ReadAllLines(fileName).ToList() : new List<string>();
		}

		/// <summary>The line index of the section's header, and of the key's line in it (-1 when missing).</summary>
		private static void Find(List<string> lines, string section, string key, out int header, out int line, out int end)
		{
			header = line = -1;
			end = lines.Count;
			for (int i = 0; i < lines.Count; i++)
			{
				string text = lines[i].Trim();
				if (text.StartsWith("[") && text.EndsWith("]"))
				{
					if (header >= 0)
					{
						end = i;
						return;
					}
					if (string.Equals(text.Substring(1, text.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase))
						header = i;
				}
				else if (header >= 0 && line < 0 && text.Contains("=") && string.Equals(text.Substring(0, text.IndexOf('=')).Trim(), key, StringComparison.OrdinalIgnoreCase))
					line = i;
			}
		}

		public string ReadString(string section, string key, string defVal)
		{
			List<string> lines = Lines();
			int line;
			Find(lines, section, key, out _, out line, out _);
			return line < 0 ? defVal : lines[line].Substring(lines[line].IndexOf('=') + 1).Trim();
		}

		public int ReadInteger(string section, string key, int defVal)
		{
			int value;
			return int.TryParse(ReadString(section, key, ""), NumberStyles.Integer, CultureInfo.InvariantCulture, out value) ? value : defVal;
		}

		public bool ReadBoolean(string section, string key, bool defVal)
		{
			string text = ReadString(section, key, "");
			bool value;
			if (bool.TryParse(text, out value))
				return value;
			int number;
			return int.TryParse(text, out number) ? number != 0 : defVal;
		}

		public bool Write(string section, string key, object value)
		{
			List<string> lines = Lines();
			int header, line, end;
			Find(lines, section, key, out header, out line, out end);
			string text = key + "=" + Convert.ToString(value, CultureInfo.InvariantCulture);
			if (line >= 0)
				lines[line] = text;
			else if (header >= 0)
				lines.Insert(end, text);
			else
			{
				lines.Add("[" + section + "]");
				lines.Add(text);
			}
			File.WriteAllLines(fileName, lines);
			return true;
		}
	}
}
