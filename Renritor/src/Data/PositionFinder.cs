using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Text.RegularExpressions;
using Renritor.Exception;

namespace Renritor.Data
{
    /// <summary>
    /// An entry of the position finder (TB_POSITIONFINDER with its steps in TB_POSITIONFINDER_STEP):
    /// up to five search steps, each with a title, the column its input is compared with, how the
    /// value is entered, the statement listing its values (key, shown value) and the statement giving
    /// the feature ids of the chosen values. A statement's {0}..{4} stand for the steps' values.
    /// </summary>
    [Serializable]
    public class PositionFinderEntry
    {
        /// <summary>How the entry is shown: step by step, one flat search, or a search plug-in.</summary>
        public enum GUITypeEnum
        {
            Standard = 0,
            Flat = 1,
            FLAT = Flat,
            FLAT_FUNCTION = Flat,
            Plugin = 2,
            /// <summary>A search a solution of the product provides, which has no result page.</summary>
            SOLUTION_SEARCH = 3
        }

        /// <summary>How a step's value is entered.</summary>
        public enum InputType
        {
            Combobox = 0,
            Listbox = 1,
            Textbox = 2,
            ContextSensitiveTextbox = 3,
            AC_Textbox = ContextSensitiveTextbox
        }

        /// <summary>A value of a step's list: its key and the text shown.</summary>
        [Serializable]
        public class PFSeqResult
        {
            public PFSeqResult(string key, string value)
            {
                Key = key;
                Value = value;
            }

            public string Key { get; private set; }
            public string Value { get; private set; }
        }

        /// <summary>A row of a flat search: its primary key and the input columns' values.</summary>
        [Serializable]
        public class PFFlatResult
        {
            public PFFlatResult(string key, string[] values)
            {
                Key = key;
                Values = values;
            }

            public string Key { get; private set; }

            /// <summary>The values of the five steps' input columns (empty where a step has none).</summary>
            public string[] Values { get; private set; }

            public string Value1 { get { return Values[0]; } }
            public string Value2 { get { return Values[1]; } }
            public string Value3 { get { return Values[2]; } }
            public string Value4 { get { return Values[3]; } }
            public string Value5 { get { return Values[4]; } }
        }

        private readonly string[] titles = new string[5];
        private readonly string[] inputColumns = new string[5];
        private readonly string[] selectStatements = new string[5];
        private readonly string[] geometryStatements = new string[5];
        private readonly InputType[] inputTypes = new InputType[5];
        private readonly string[] notFoundMessages = new string[5];

        [NonSerialized]
        private TBConnection connection;

        internal PositionFinderEntry(TBConnection connection, IDataRecord row)
        {
            this.connection = connection;
            ID = row.GetInt64(0);
            Name = row.GetString(1);
            GuiType = (GUITypeEnum)row.GetInt32(2);
            TableName = Text(row, 3);
            PrimaryKeyColumn = Text(row, 4);
            GeometryColumn = Text(row, 5);
        }

        internal void SetStep(IDataRecord row)
        {
            int i = row.GetInt32(1) - 1;
            titles[i] = Text(row, 2);
            inputColumns[i] = Text(row, 3);
            inputTypes[i] = row.IsDBNull(4) ? InputType.Combobox : (InputType)row.GetInt32(4);
            selectStatements[i] = Text(row, 5);
            geometryStatements[i] = Text(row, 6);
            notFoundMessages[i] = Text(row, 7);
        }

        private static string Text(IDataRecord row, int i)
        {
            return row.IsDBNull(i) ? null : Convert.ToString(Attribute.Read(row, i), CultureInfo.InvariantCulture);
        }

        public long ID { get; private set; }
        public string Name { get; private set; }
        public GUITypeEnum GuiType { get; private set; }
        public string TableName { get; private set; }
        public string PrimaryKeyColumn { get; private set; }
        public string GeometryColumn { get; private set; }

        /// <summary>A search plug-in's assembly file, namespace and class: its first three steps' statements.</summary>
        public string AssemblyName { get { return selectStatements[0]; } }
        public string Namespace { get { return selectStatements[1]; } }
        public string ClassName { get { return selectStatements[2]; } }

        public string StatementTitle1 { get { return titles[0]; } }
        public string StatementTitle2 { get { return titles[1]; } }
        public string StatementTitle3 { get { return titles[2]; } }
        public string StatementTitle4 { get { return titles[3]; } }
        public string StatementTitle5 { get { return titles[4]; } }
        public string InputColumn1 { get { return inputColumns[0]; } }
        public string InputColumn2 { get { return inputColumns[1]; } }
        public string InputColumn3 { get { return inputColumns[2]; } }
        public string InputColumn4 { get { return inputColumns[3]; } }
        public string InputColumn5 { get { return inputColumns[4]; } }
        public string SelectStatement1 { get { return selectStatements[0]; } }
        public string SelectStatement2 { get { return selectStatements[1]; } }
        public string SelectStatement3 { get { return selectStatements[2]; } }
        public string SelectStatement4 { get { return selectStatements[3]; } }
        public string GeometryStatement1 { get { return geometryStatements[0]; } }
        public string GeometryStatement2 { get { return geometryStatements[1]; } }
        public string GeometryStatement3 { get { return geometryStatements[2]; } }
        public string GeometryStatement4 { get { return geometryStatements[3]; } }
        public InputType InputType1 { get { return inputTypes[0]; } }
        public InputType InputType2 { get { return inputTypes[1]; } }
        public InputType InputType3 { get { return inputTypes[2]; } }
        public InputType InputType4 { get { return inputTypes[3]; } }
        public string NotFoundMsg1 { get { return notFoundMessages[0]; } }
        public string NotFoundMsg2 { get { return notFoundMessages[1]; } }
        public string NotFoundMsg3 { get { return notFoundMessages[2]; } }
        public string NotFoundMsg4 { get { return notFoundMessages[3]; } }

        /// <summary>The values (key, shown text) of step <paramref name="fieldNumber"/> for the steps' values so far.</summary>
        public ArrayList ExecuteSequentialSearch(int fieldNumber, string[] parameters)
        {
            ArrayList result = new ArrayList();
            using (IDataReader reader = Execute(selectStatements[fieldNumber - 1], parameters))
            {
                while (reader.Read())
                {
                    if (reader.IsDBNull(reader.FieldCount - 1))
                        continue;
                    string value = Text(reader, reader.FieldCount - 1);
                    result.Add(new PFSeqResult(Text(reader, 0) ?? value, value));
                }
            }
            return result;
        }

        /// <summary>The feature ids that step <paramref name="searchNumber"/>'s geometry statement gives for the steps' values.</summary>
        public long[] GetSequentialFeatureId(int searchNumber, string[] parameters)
        {
            List<long> fids = new List<long>();
            using (IDataReader reader = Execute(geometryStatements[searchNumber - 1], parameters))
            {
                while (reader.Read())
                    if (!reader.IsDBNull(0))
                        fids.Add(Convert.ToInt64(reader.GetValue(0)));
            }
            return fids.ToArray();
        }

        /// <summary>
        /// The rows of the entry's table whose input columns match the given values (empty ones are
        /// left out; * and ? match any text and character), each a <see cref="PFFlatResult"/> of its
        /// primary key and its input columns' values.
        /// </summary>
        public ArrayList ExecuteFlatSearch(string[] parameters)
        {
            List<string> columns = new List<string> { PrimaryKeyColumn };
            List<string> where = new List<string>();
            List<string> values = new List<string>();
            for (int i = 0; i < inputColumns.Length; i++)
            {
                if (string.IsNullOrEmpty(inputColumns[i]))
                {
                    columns.Add("''");
                    continue;
                }
                columns.Add(inputColumns[i]);
                if (parameters != null && i < parameters.Length && !string.IsNullOrEmpty(parameters[i]))
                {
                    where.Add(inputColumns[i] + " LIKE {" + values.Count + "}");
                    values.Add(parameters[i].Replace('*', '%').Replace('?', '_'));
                }
            }
            string sql = "SELECT " + string.Join(", ", columns.ToArray()) + " FROM " + TableName
                + (where.Count > 0 ? " WHERE " + string.Join(" AND ", where.ToArray()) : string.Empty);
            ArrayList result = new ArrayList();
            using (IDataReader reader = Execute(sql, values.ToArray()))
            {
                while (reader.Read())
                {
                    string[] row = new string[reader.FieldCount - 1];
                    for (int i = 0; i < row.Length; i++)
                        row[i] = Text(reader, i + 1) ?? string.Empty;
                    result.Add(new PFFlatResult(Text(reader, 0) ?? string.Empty, row));
                }
            }
            return result;
        }

        /// <summary>Runs a statement with its {n} (quoted or not) bound to the n-th value; a database error is a TBException naming the statement.</summary>
        private IDataReader Execute(string statement, string[] parameters)
        {
            string sql = Regex.Replace(statement, @"'?\{(\d+)\}'?", m => "@p" + m.Groups[1].Value);
            IDbCommand command = connection.TBSysConnection.CreateCommand(sql);
            foreach (Match m in Regex.Matches(sql, @"@p(\d+)"))
            {
                if (command.Parameters.Contains(m.Value))
                    continue;
                int index = int.Parse(m.Groups[1].Value);
                IDbDataParameter parameter = command.CreateParameter();
                parameter.ParameterName = m.Value;
                parameter.Value = parameters != null && index < parameters.Length && parameters[index] != null ? (object)parameters[index] : DBNull.Value;
                command.Parameters.Add(parameter);
            }
            try
            {
                return command.ExecuteReader();
            }
            catch (DbException e)
            {
                command.Dispose();
                throw new TBException(e.Message, TBExceptionCaller.TBPositionFinderEntry_ExecuteSequentialSearch, statement);
            }
        }
    }

    /// <summary>The position finder entries of a data connection by id; an unknown id gives null.</summary>
    public class PositionFinderEntryCollection : IEnumerable
    {
        private readonly List<PositionFinderEntry> entries = new List<PositionFinderEntry>();

        internal PositionFinderEntryCollection(TBConnection connection)
        {
            Dictionary<long, PositionFinderEntry> byId = new Dictionary<long, PositionFinderEntry>();
            using (IDbCommand command = connection.TBSysConnection.CreateCommand(
                "SELECT ID, NAME, GUI_TYPE, TABLE_NAME, PRIMARY_KEY_COLUMN, GEOMETRY_COLUMN FROM TB_POSITIONFINDER ORDER BY NAME"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    PositionFinderEntry entry = new PositionFinderEntry(connection, reader);
                    entries.Add(entry);
                    byId[entry.ID] = entry;
                }
            }
            using (IDbCommand command = connection.TBSysConnection.CreateCommand(
                "SELECT POSITIONFINDER_ID, STEP, TITLE, INPUT_COLUMN, INPUT_TYPE, SELECT_STATEMENT, GEOMETRY_STATEMENT, NOT_FOUND_MSG FROM TB_POSITIONFINDER_STEP"))
            using (IDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    PositionFinderEntry entry;
                    if (byId.TryGetValue(reader.GetInt64(0), out entry))
                        entry.SetStep(reader);
                }
            }
        }

        public int Count
        {
            get { return entries.Count; }
        }

        public PositionFinderEntry this[long id]
        {
            get { return entries.Find(e => e.ID == id); }
        }

        public IEnumerator GetEnumerator()
        {
            return entries.GetEnumerator();
        }
    }

    public partial class TBConnection
    {
        private PositionFinderEntryCollection positionFinder;

        /// <summary>The position finder entries of the connection's database, read once.</summary>
        public PositionFinderEntryCollection PositionFinder
        {
            get
            {
                if (positionFinder == null)
                    positionFinder = new PositionFinderEntryCollection(this);
                return positionFinder;
            }
        }
    }
}
