/*
 * Starts the SqlSheet application through its own non-public entry point and drives its form by
 * script: text typed into named controls, buttons clicked, then the status label and result grid
 * read back. The On handlers run against SqlSheetForm in the order they are registered. Connecting
 * must therefore come first, and the last handler closes the form so that Run returns. The
 * captured strings are asserted only after Run has finished. A second test drives the exception
 * dialog's Exit button and checks that the session temp folder is gone afterwards.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.UUDM.Embedded;
using Renritor.TestSupport;
using Xunit;

namespace SqlSheet.Tests
{
    /// <summary>SqlSheet from its start: the worksheet runs typed SQL against the sample database.</summary>
    public class ProgramTests
    {
        /// <summary>
        /// Runs before any test in the class uses it, so XDG_DATA_HOME, the standard per-user data
        /// directory variable, already points into the temp folder when the application starts.
        /// </summary>
        static ProgramTests()
        {
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), "148-data"));
        }

        /// <summary>
        /// GetType returns null if the type name no longer matches, and the following GetMethod
        /// call would then throw a NullReferenceException. Invoke(null, null) fits a static Main
        /// that takes no parameters.
        /// </summary>
        private static void Main()
        {
            typeof(Renritor.SqlSheet.SqlSheetForm).Assembly.GetType("SqlSheet.Program")
                .GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
        }

        /// <summary>
        /// Builds a handler that types the statement, clicks Run and then passes the same form to
        /// then, so the caller reads what this statement produced.
        /// </summary>
        private static Action<Form> RunSql(string sql, Action<Form> then)
        {
            return f =>
            {
                FormScript.Type(f, "SqlTextBox", sql);
                FormScript.Click(f, "RunButton");
                then(f);
            };
        }

        /// <summary>
        /// The status label carries the row count, the affected count or the error text, depending
        /// on the statement just run.
        /// </summary>
        private static string Status(Form f)
        {
            return FormScript.Find<Label>(f, "StatusLabel").Text;
        }

        [Fact]
        public void RunsQueriesAndChangesAndReportsErrors()
        {
            string database = FormScript.SampleDatabase("148-sqlsheet");
            // The handlers fill these in and the asserts read them after Run; any handler that
            // never ran leaves its value null.
            string rows = null, changed = null, error = null, after = null;
            string[] names = null, values = null;
            FormScript script = new FormScript();
            script.On("SqlSheetForm", f =>
                {
                    FormScript.Type(f, "DatabaseTextBox", database);
                    FormScript.Click(f, "ConnectButton");
                })
                .On("SqlSheetForm", RunSql("SELECT NAME, DEPTH FROM WW_MANHOLE WHERE DEPTH > 2.2 ORDER BY NAME", f =>
                {
                    DataGridView grid = FormScript.Find<DataGridView>(f, "ResultGrid");
                    rows = Status(f);
                    // The depth filter is expected to give exactly two rows, so rows 0 and 1
                    // exist; the second column is named after the selected DEPTH.
                    names = new[] { grid.Rows[0].Cells[0].Value.ToString(), grid.Rows[1].Cells[0].Value.ToString(), grid.Columns[1].Name };
                }))
                .On("SqlSheetForm", RunSql("UPDATE WW_PIPE SET MATERIAL = 'PE' WHERE DIAMETER_MM < 350", f => changed = Status(f)))
                // A national-grid manhole's values have more digits than a single-precision float holds (SQLite's REAL is an
                // 8-byte float); another's cover level and depth are text that is no number, which SQLite keeps in its REAL column.
                .On("SqlSheetForm", RunSql("INSERT INTO WW_MANHOLE (ID, NAME, X, Y, COVER_LEVEL, DEPTH) VALUES (308, 'SV-308', 3512345.37, 5401234.63, 409.123456789, 1.23456789),"
                    + " (309, 'SV-309', 3512351.93, 5401240.18, '412,30', '')", f => { }))
                .On("SqlSheetForm", RunSql("SELECT X, Y, COVER_LEVEL, DEPTH FROM WW_MANHOLE WHERE ID > 300 ORDER BY ID", f =>
                {
                    DataGridView grid = FormScript.Find<DataGridView>(f, "ResultGrid");
                    // Flattens the grid row by row and cell by cell. For IDs 308 and 309 that
                    // gives X, Y, COVER_LEVEL and DEPTH twice, eight display strings in all.
                    values = grid.Rows.Cast<DataGridViewRow>().SelectMany(r => r.Cells.Cast<DataGridViewCell>()).Select(c => (string)c.FormattedValue).ToArray();
                }))
                .On("SqlSheetForm", RunSql("SELECT * FROM NO_SUCH_TABLE", f => error = Status(f)))
                .On("SqlSheetForm", RunSql("SELECT MATERIAL FROM WW_PIPE WHERE ID = 1", f =>
                {
                    // Reads pipe 1 back after the UPDATE; closing the form ends the application
                    // loop, so script.Run can return.
                    after = FormScript.Find<DataGridView>(f, "ResultGrid").Rows[0].Cells[0].Value.ToString();
                    f.Close();
                }));
            // Blocks until Main returns or the script gives up.
            script.Run(Main);

            // Checked first: after a timeout the captures stay null and the later asserts would
            // fail for an unrelated reason.
            Assert.False(script.TimedOut);
            Assert.Equal("2 rows", rows);
            Assert.Equal(new[] { "MH-002", "MH-003", "DEPTH" }, names);
            Assert.Equal("1 rows affected", changed);
            // The doubles come back with every digit they were inserted with, and the text values
            // '412,30' and '' come back unchanged.
            Assert.Equal(new[] { "3512345.37", "5401234.63", "409.123456789", "1.23456789", "3512351.93", "5401240.18", "412,30", "" }, values);
            Assert.Contains("no such table: NO_SUCH_TABLE", error);
            Assert.Equal("PE", after);
        }

        [Fact]
        public void EndingTheProcessFromTheExceptionDialogDeletesTheSessionFiles()
        {
            // The application is started and closed once before the session folder is created with
            // a file, so the folder the dialog must remove is the one the test filled.
            FormScript script = new FormScript();
            script.On("SqlSheetForm", f => f.Close());
            script.Run(Main);
            Directory.CreateDirectory(EmbeddedConstants.SessionTempPath);
            File.WriteAllText(Path.Combine(EmbeddedConstants.SessionTempPath, "page.db"), "x");
            int exitCode = 0;
            // Replaces the exit action with a recorder, so clicking Exit stores the code instead
            // of ending the test process.
            Renritor.ExceptionDialog.Dialog.Exit = code => exitCode = code;

            script = new FormScript();
            script.On("Dialog", f => FormScript.Click(f, "ExitButton"));
            // A new script clicks ExitButton as soon as the Dialog form appears.
            script.Run(() => Renritor.ExceptionDialog.Dialog.ShowExceptionDialog(new InvalidOperationException("broken")));

            Assert.Equal(1, exitCode);
            Assert.False(Directory.Exists(EmbeddedConstants.SessionTempPath));
        }
    }
}
