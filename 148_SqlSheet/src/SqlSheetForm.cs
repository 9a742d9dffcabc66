/*
 * Builds the window in code, then routes everything through one shared connection field. Connect
 * disposes any previous connection, opens a new one and enables Run only when the open succeeds.
 * The Run button and F5 both call Run, which sends the sheet's text over that connection and fills
 * the grid from the reader. Closing the form disposes the connection. Run is reachable only while
 * the Run button is enabled, so Connect must succeed before any SQL runs.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Renritor.Data.Provider;

namespace Renritor.SqlSheet
{
    /// <summary>
    /// The SQL worksheet: connects to a database (the SQLite file "renritor.db" beside the
    /// program unless another is typed), runs the SQL typed in the sheet (Run or F5) and shows
    /// the rows it returns in the grid, or how many rows it changed. A database error shows in
    /// the status line.
    /// </summary>
    public class SqlSheetForm : Form
    {
        private readonly TextBox databaseTextBox = new TextBox { Name = "DatabaseTextBox", Dock = DockStyle.Fill };
        private readonly Button connectButton = new Button { Name = "ConnectButton", Text = "Connect", AutoSize = true };
        private readonly TextBox sqlTextBox = new TextBox { Name = "SqlTextBox", Multiline = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill, Font = new Font(FontFamily.GenericMonospace, 10), AcceptsReturn = true };
        private readonly Button runButton = new Button { Name = "RunButton", Text = "Run (F5)", AutoSize = true, Enabled = false };
        private readonly DataGridView resultGrid = new DataGridView { Name = "ResultGrid", Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false };
        private readonly Label statusLabel = new Label { Name = "StatusLabel", Dock = DockStyle.Bottom, Height = 22 };
        /// <summary>
        /// Null until Connect opens one. It is set back to null after a failed connect and when the
        /// form closes, through CloseConnection.
        /// </summary>
        private DbConnection connection;

        public SqlSheetForm()
        {
            Text = "SqlSheet";
            ClientSize = new Size(800, 560);
            StartPosition = FormStartPosition.CenterScreen;
            // With key preview on, the form's KeyDown sees F5 even when the focus is in the SQL
            // text box or the grid.
            KeyPreview = true;

            databaseTextBox.Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "renritor.db");
            TableLayoutPanel top = new TableLayoutPanel { Dock = DockStyle.Top, ColumnCount = 3, Height = 32 };
            top.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            top.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            top.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            top.Controls.Add(new Label { Text = "SQLite database", AutoSize = true, Anchor = AnchorStyles.Left });
            top.Controls.Add(databaseTextBox);
            top.Controls.Add(connectButton);

            SplitContainer split = new SplitContainer { Dock = DockStyle.Fill, Orientation = Orientation.Horizontal };
            FlowLayoutPanel runPanel = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34 };
            runPanel.Controls.Add(runButton);
            split.Panel1.Controls.Add(sqlTextBox);
            split.Panel1.Controls.Add(runPanel);
            split.Panel2.Controls.Add(resultGrid);

            // The fill control is added first so that WinForms docks the later-added top panel and
            // status label first and the split takes only the space they leave.
            Controls.Add(split);
            Controls.Add(top);
            Controls.Add(statusLabel);
            split.SplitterDistance = 160;

            connectButton.Click += delegate { Connect(); };
            runButton.Click += delegate { Run(); };
            KeyDown += SqlSheetForm_KeyDown;
            FormClosed += delegate { CloseConnection(); };
        }

        private void SqlSheetForm_KeyDown(object sender, KeyEventArgs e)
        {
            // The Enabled check keeps F5 from running anything while there is no open connection.
            // Setting Handled keeps the focused control from also acting on the key.
            if (e.KeyCode == Keys.F5 && runButton.Enabled)
            {
                e.Handled = true;
                Run();
            }
        }

        private void Connect()
        {
            // Dropping the old connection and disabling Run first means a failed attempt ends with
            // no connection and Run off, never with a stale one.
            CloseConnection();
            runButton.Enabled = false;
            try
            {
                connection = new ConnectionIdentifier.SQLite(databaseTextBox.Text).CreateConnection();
                connection.Open();
            }
            catch (DbException ex)
            {
                // Disposes a connection that was created but failed to open, so the field is null
                // again.
                CloseConnection();
                statusLabel.Text = ex.Message;
                return;
            }
            runButton.Enabled = true;
            statusLabel.Text = "Connected to " + databaseTextBox.Text;
        }

        private void Run()
        {
            using (DbCommand command = connection.CreateCommand())
            {
                command.CommandText = sqlTextBox.Text;
                try
                {
                    using (DbDataReader reader = command.ExecuteReader())
                    {
                        // A statement that returns no columns, such as an INSERT or UPDATE,
                        // reports its affected row count and clears the grid instead of showing an
                        // empty table.
                        if (reader.FieldCount == 0)
                        {
                            resultGrid.DataSource = null;
                            statusLabel.Text = reader.RecordsAffected + " rows affected";
                            return;
                        }
                        // The values as the rows hold them (DataTable.Load takes a REAL column as the provider's single-precision float).
                        DataTable table = new DataTable();
                        for (int i = 0; i < reader.FieldCount; i++)
                        {
                            string name = reader.GetName(i);
                            // Renames duplicate column names by adding a number. For three columns
                            // named "id", the third tries "id" and then "id1" (both taken) and
                            // becomes "id2".
                            for (int n = 1; table.Columns.Contains(name); n++)
                                name = reader.GetName(i) + n;
                            table.Columns.Add(name, reader.GetFieldType(i) == typeof(float) ? typeof(object) : reader.GetFieldType(i));
                        }
                        // One buffer is reused for every row, because Rows.Add copies the values
                        // into a new DataRow.
                        object[] values = new object[reader.FieldCount];
                        while (reader.Read())
                        {
                            for (int i = 0; i < values.Length; i++)
                                values[i] = Renritor.Data.Attribute.Read(reader, i);
                            table.Rows.Add(values);
                        }
                        resultGrid.DataSource = table;
                        statusLabel.Text = table.Rows.Count + " rows";
                    }
                }
                catch (DbException ex)
                {
                    // On an SQL error only the status line changes, so the grid keeps the previous
                    // result.
                    statusLabel.Text = ex.Message;
                }
            }
        }

        private void CloseConnection()
        {
            if (connection != null)
                connection.Dispose();
            connection = null;
        }
    }
}
