using System;
using System.Collections.Generic;
using System.Data;

namespace Renritor.Data
{
    /// <summary>
    /// The database views of a data connection, by upper-case name, each with the tables its
    /// statement reads (the tables whose names its SQL names), as the map finds a view layer's features.
    /// </summary>
    public class Views
    {
        private readonly Dictionary<string, string[]> views = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase);

        public Views(TBConnection connection)
        {
            List<string> tables = new List<string>();
            List<KeyValuePair<string, string>> viewSql = new List<KeyValuePair<string, string>>();
            using (IDbCommand command = connection.TBSysConnection.CreateCommand("SELECT type, name, sql FROM sqlite_master WHERE type IN ('table', 'view')"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    if (reader.GetString(0) == "table")
                        tables.Add(reader.GetString(1).ToUpperInvariant());
                    else
                        viewSql.Add(new KeyValuePair<string, string>(reader.GetString(1).ToUpperInvariant(), reader.IsDBNull(2) ? string.Empty : reader.GetString(2).ToUpperInvariant()));
                }
            }
            foreach (KeyValuePair<string, string> view in viewSql)
                views[view.Key] = tables.FindAll(t => System.Text.RegularExpressions.Regex.IsMatch(view.Value, @"\b" + System.Text.RegularExpressions.Regex.Escape(t) + @"\b")).ToArray();
        }

        public bool IsView(string name)
        {
            return views.ContainsKey(name);
        }

        /// <summary>The tables the view reads; none for a name that is no view.</summary>
        public string[] GetTableNames(string name)
        {
            string[] tables;
            return views.TryGetValue(name, out tables) ? tables : new string[0];
        }
    }
}
