/*
 * Holds a set of triples as rows of an in-memory DataTable, storing subject, predicate and object
 * as text plus a parse-type marker that is either Constants.Literal or Constants.Resource.
 * Statements enter through AddStatement, which flattens each Node to its ToString text. They leave
 * through FindStatements, which rebuilds fresh Statement and Node objects from the stored strings.
 * Lookups treat a null subject, predicate or object as a wildcard and compare the other parts by
 * text. ToStream, ToStatements and ShowStatements expose the whole table for serializing, printing
 * or viewing in a modal grid.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Drawing;

namespace Autodesk.Gis.Map.Internal.ResourceManager
{
    public class Model
    {
        /// <summary>
        /// Column order here is the order in which the internal AddStatement passes values to
        /// Rows.Add, so the two must change together; the list is static and shared, but
        /// constructors only read it.
        /// </summary>
        private static List<string> columnNames = new List<string>(
            new string[] {
                Constants.Subject, 
                Constants.Predicate, 
                Constants.Object,
                Constants.ParseTypeColumn});
        
         /// <summary>
         /// Each row is one triple; the table has no columns until the constructor adds them.
         /// </summary>
         internal DataTable statements = new DataTable("Statements");
     
        public Model()
        {
            // Plain DataColumns default to the string type, which matches the Field<string> reads
            // used everywhere else.
            columnNames.ForEach(
                columnName => statements.Columns.Add(new DataColumn(columnName)));
        }
        public void AddStatements(Stream stream)
        {
            // ToList reads the whole sequence before any row is added, so passing this model's own
            // ToStream result does not grow the table while it is being enumerated.
            stream.Statements.ToList().ForEach(stat => AddStatement(stat));
        }
        /// <summary>
        /// Utility method used to add triples to the model
        /// </summary>
        /// Adds the specified triple to the RDF Model.
        public void AddStatement(Statement statement)
        {
            // Subject and predicate are required; a null object is allowed and is stored as an
            // empty string.
            if(statement.Subject == null || statement.Predicate == null)
            {
                throw new InvalidDataException();
            }
            // With no object the row is marked Literal, because isLiteral keeps its initial true.
            bool isLiteral = true;
            string rdfObject = string.Empty;
            if(statement.Object != null)
            {
                rdfObject = statement.Object.ToString();
                // Only a node whose Type is Literal gets the Literal marker; a node built with
                // Node(Uri) defaults to Resource.
                isLiteral = (NodeType.Literal == statement.Object.Type);
            }
            AddStatement(
                statement.Subject.ToString(), 
                statement.Predicate.ToString(), 
                rdfObject, 
                isLiteral);
        }
        /// <summary>
        /// Utility method used to remove triples from the model
        /// </summary>
        public void RemoveStatement(Statement statement)
        {
            // Null parts act as wildcards, so a statement with only a subject matches the first
            // row for that subject.
            IEnumerable<DataRow> rows = FindRows(
                statement.Subject, statement.Predicate, statement.Object);
            // Only the first matching row is removed, so duplicate triples need one call each; no
            // match leaves the table unchanged.
            if(rows.Count() > 0)
                statements.Rows.Remove(rows.First());
        }
        internal void AddStatement(
            string rdfSubject, 
            string rdfPredicate, 
            string rdfObject, 
            bool isLiteral)
        {
            // Values go in column order: subject, predicate, object, parse type. Duplicates are
            // not checked and become separate rows.
            statements.Rows.Add(
                new object[] 
                { 
                    rdfSubject, 
                    rdfPredicate, 
                    rdfObject, 
                    (isLiteral) ? Constants.Literal : Constants.Resource
                });
        }
        internal void RemoveStatement(
            Node rdfSubject, Node rdfPredicate, Node rdfObject)
        {
            // Unlike the public overload, all three nodes must be non-null and match exactly, and
            // First throws InvalidOperationException when no row matches.
            statements.Rows.Remove(
                statements
                    .AsEnumerable()
                    .Where(stat =>
                        {
                            return
                                stat.Field<string>(Constants.Subject) ==
                                    rdfSubject.ToString() &&
                                    stat.Field<string>(Constants.Predicate) ==
                                        rdfPredicate.ToString() &&
                                    stat.Field<string>(Constants.Object) ==
                                        rdfObject.ToString();
                        }).First());
        }
        public IEnumerable<Statement> FindStatements(Statement statement)
        {
            return FindStatements(statement.Subject, statement.Predicate, statement.Object);
        }
        public IEnumerable<Statement> FindStatements(Node rdfSubject, Node rdfPredicate, Node rdfObject)
        {
            // The query is lazy: rows are read when the result is enumerated, so table changes
            // made before then appear in it.
            IEnumerable<DataRow> rows = FindRows(rdfSubject, rdfPredicate, rdfObject);

            return
                rows.Select(row =>
                    {
                        // The stored parse-type text decides literalness; rows stored with
                        // Constants.Resource come back as resource nodes.
                        return CreateStatement(
                             row.Field<string>(Constants.Subject),
                             row.Field<string>(Constants.Predicate),
                             row.Field<string>(Constants.Object),
                             row.Field<string>(Constants.ParseTypeColumn) == Constants.Literal);
                    });
        }
        /// <summary>
        /// Picks one of eight queries by which arguments are null, and each non-null node must
        /// equal the stored column text from its ToString. For example (s, null, o) keeps rows
        /// whose Subject equals s.ToString() and whose Object equals o.ToString(), whatever the
        /// predicate.
        /// </summary>
        private IEnumerable<DataRow> FindRows(
            Node rdfSubject, Node rdfPredicate, Node rdfObject)
        {
            if (rdfSubject == null &&
                    rdfPredicate == null && rdfObject == null)
            {
                // All three null returns every row in table order.
                return
                    from stat in statements.AsEnumerable()
                    select stat;
            }
            if (rdfSubject != null &&
                    rdfPredicate == null && rdfObject == null)
            {
                return
                    from stat in statements.AsEnumerable()
                    where stat.Field<string>(Constants.Subject) ==
                            rdfSubject.ToString()
                    select stat;
            }
            if (rdfSubject == null &&
                    rdfPredicate != null && rdfObject == null)
            {
                return
                    from stat in statements.AsEnumerable()
                    where stat.Field<string>(Constants.Predicate) ==
                            rdfPredicate.ToString()
                    select stat;
            }
            if (rdfSubject == null &&
                    rdfPredicate == null && rdfObject != null)
            {
                return
                    from stat in statements.AsEnumerable()
                    where stat.Field<string>(Constants.Object) ==
                            rdfObject.ToString()
                    select stat;
            }
            if (rdfSubject != null &&
                    rdfPredicate != null && rdfObject == null)
            {
                return
                    from stat in statements.AsEnumerable()
                    where
                        stat.Field<string>(Constants.Subject) ==
                            rdfSubject.ToString() &&
                        stat.Field<string>(Constants.Predicate) ==
                            rdfPredicate.ToString()
                    select stat;
            }
            if (rdfSubject == null &&
                    rdfPredicate != null && rdfObject != null)
            {
                return
                    from stat in statements.AsEnumerable()
                    where
                        stat.Field<string>(Constants.Predicate) ==
                            rdfPredicate.ToString() &&
                        stat.Field<string>(Constants.Object) ==
                            rdfObject.ToString()
                    select stat;
            }
            if (rdfSubject != null &&
                    rdfPredicate == null && rdfObject != null)
            {
                return
                    from stat in statements.AsEnumerable()
                    where
                        stat.Field<string>(Constants.Subject) ==
                            rdfSubject.ToString() &&
                        stat.Field<string>(Constants.Object) ==
                            rdfObject.ToString()
                    select stat;
            }
            // Reached only when all three nodes are non-null, so each ToString call here has a
            // node to work on.
            return
                from stat in statements.AsEnumerable()
                where
                    stat.Field<string>(Constants.Subject) ==
                        rdfSubject.ToString() &&
                    stat.Field<string>(Constants.Predicate) ==
                        rdfPredicate.ToString() &&
                    stat.Field<string>(Constants.Object) ==
                        rdfObject.ToString()
                select stat;
        }
        /// <summary>
        /// Utility method used to create In-memory Statement objects
        /// using string representations of the desired triple
        /// </summary>
        private Statement CreateStatement(string rdfSubject, string rdfPredicate, string rdfObject, bool isLiteral)
        {
            // Subject and predicate use Node(Uri), so their Type is Resource and their Language is
            // null; only the object gets language "en" and the stored literal flag. The local Uri
            // type only wraps the string, so stored text is not checked here.
            return
                new Statement()
                {
                    Subject = new Node(new Uri(rdfSubject)),
                    Predicate = new Node(new Uri(rdfPredicate)),
                    Object = new Node(new Uri(rdfObject), "en", isLiteral)
                };
        }
        /// <summary>
        /// Retrieves the object of the given subject and predicate from the given model. If one
        /// exists the object node.
        /// </summary>
        public Node GetTarget(Node subject, Node predicate)
        {
            // A null subject or predicate widens the match to any value of that part.
            IEnumerable<Statement> statements = FindStatements(subject, predicate, null);
            // Count and First each enumerate the query, so the table is scanned twice; with
            // several matches the first row in table order wins.
            if (statements.Count() > 0)
                return statements.First().Object;
            return null;
        }
        public Stream ToStream()
        {
            // The sequence reads the table when it is enumerated, not when the stream is created.
            return
                new Stream()
                {
                    Statements = FindStatements(null, null, null)
                };
        }
        public string ToStatements()
        {
            StringBuilder statements = new StringBuilder();
            // Writes one bracketed line per row in table order and leaves out the parse-type
            // column; an empty table yields an empty string.
            foreach (DataRow row in this.statements.Rows)
            {
                statements.Append(
                    string.Format(
                        "[{0}, {1}, {2}]{3}", 
                        row.Field<string>(Constants.Subject),
                        row.Field<string>(Constants.Predicate), 
                        row.Field<string>(Constants.Object), 
                        Environment.NewLine));
            }
            return statements.ToString();
        }
        public void ShowStatements()
        {
            DataGrid dataGrid = new DataGrid();

            // Binding through a DataView shows the table's current rows, and ReadOnly below blocks
            // edits from the grid.
            DataView table = new DataView(this.statements);
            dataGrid.DataSource = table;
            dataGrid.AlternatingBackColor = Color.OldLace;
            dataGrid.BackColor = Color.OldLace;
            dataGrid.BackgroundColor = Color.Tan;
            dataGrid.BorderStyle = BorderStyle.None;
            dataGrid.CaptionBackColor = Color.SaddleBrown;
            dataGrid.CaptionFont = new Font("Tahoma", 8.0f, FontStyle.Bold);
            dataGrid.CaptionForeColor = Color.OldLace;
            dataGrid.CaptionText = "Resource Manager Raw Contents";
            dataGrid.DataMember = "";
            dataGrid.Dock = DockStyle.Fill;
            dataGrid.FlatMode = true;
            dataGrid.Font = new Font("Comic Sans MS", 9.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGrid.ForeColor = Color.DarkSlateGray;
            dataGrid.GridLineColor = Color.Tan;
            dataGrid.HeaderBackColor = Color.Wheat;
            dataGrid.HeaderFont = new Font("Tahoma", 8.0f, FontStyle.Bold);
            dataGrid.HeaderForeColor = Color.SaddleBrown;
            dataGrid.LinkColor = Color.DarkSlateBlue;
            dataGrid.Name = "dataGrid";
            dataGrid.ParentRowsBackColor = Color.OldLace;
            dataGrid.ParentRowsForeColor = Color.DarkSlateGray;
            dataGrid.ReadOnly = true;
            dataGrid.SelectionBackColor = Color.SlateGray;
            dataGrid.SelectionForeColor = Color.White;
            dataGrid.TabIndex = 0;
            // ShowDialog blocks the caller until the user closes the form; disposing the form also
            // disposes the grid it contains.
            using (System.Windows.Forms.Form form = new System.Windows.Forms.Form()
                { Controls = { dataGrid } })
            {
                form.ShowDialog();
            }
            // These fonts were created above and are released only after the dialog has closed.
            dataGrid.CaptionFont.Dispose();
            dataGrid.Font.Dispose();
            dataGrid.HeaderFont.Dispose();
        }
    }
}
