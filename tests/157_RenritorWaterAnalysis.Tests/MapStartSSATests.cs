/*
 * Tests that run the MapStartSSA command the way the product does. Each run points the registry's
 * install location at a folder, signs in to a fresh SQLite sample database, opens the Wastewater
 * workspace and executes the command. It then reads the messages from the connection's map logic.
 * One test waits for the StormSanitary.args file to appear in the output folder and compares its
 * lines with the connection arguments. The others check the warning messages, and check that a SQL
 * failure is shown in the exception dialog through a FormScript.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using Microsoft.Win32;
using Renritor.Data.Provider;
using Renritor.TestSupport;
using Xunit;
using RenritorApplication = Renritor.Forms.Application;

namespace Renritor.WaterAnalysis.Tests
{
    /// <summary>
    /// MapStartSSA as the product runs it: sign in, open the Wastewater workspace (which loads the
    /// water analysis plug-in), run the command from the document's commands.
    /// </summary>
    public class MapStartSSATests : IDisposable
    {
        /// <summary>
        /// The test output folder is both the install location given to the command and the folder
        /// where the recorded arguments file is read.
        /// </summary>
        private static readonly string Bin = AppDomain.CurrentDomain.BaseDirectory;
        private readonly RenritorApplication application = new RenritorApplication();

        public void Dispose()
        {
            application.Dispose();
        }

        /// <summary>
        /// Overwrites the Location value under HKLM on each call, so a test must call this before
        /// RunCommand. Writing to LocalMachine needs rights to that hive.
        /// </summary>
        private static void InstallAt(string folder)
        {
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey("Software\\Autodesk\\SSA\\R6.0"))
                key.SetValue("Location", folder);
        }

        /// <summary>
        /// Sign-in, opening the workspace, then executing the command must happen in this order.
        /// The workspace assertion carries InitErrors.Description as its failure text, and the map
        /// logic returned lets callers read the messages the command left.
        /// </summary>
        private Renritor.Map.MapLogic RunCommand(string database)
        {
            application.Login(new ConnectionIdentifier.SQLite(database), "guest", "guest");
            Assert.True(application.OpenWorkspace("Wastewater"), application.InitErrors.Description);
            application.Document.Commands.Execute("MapStartSSA");
            return application.Document.Connection.GetMapLogic();
        }

        [Fact]
        public void StartsTheAnalysisProgramWithTheConnection()
        {
            string database = FormScript.SampleDatabase("157-ssa");
            string recorded = Path.Combine(Bin, "StormSanitary.args");
            // Clears any file left by an earlier run, so the wait below cannot succeed on stale
            // arguments.
            File.Delete(recorded);
            InstallAt(Bin);

            Renritor.Map.MapLogic map = RunCommand(database);

            // Polls at most 100 times at 100 ms, about 10 seconds, before reading anyway.
            for (int i = 0; i < 100 && !File.Exists(recorded); i++)
                Thread.Sleep(100);
            // Waits a little more after the file appears, so the read does not catch a file still
            // being written.
            Thread.Sleep(200);
            // For a database at /tmp/157-ssa.db this expects four lines: -db, SQLite, -conn, "Data
            // Source=/tmp/157-ssa.db".
            Assert.Equal(new[] { "-db", "SQLite", "-conn", "Data Source=" + database }, File.ReadAllLines(recorded));
            Assert.Empty(map.Messages);
        }

        [Fact]
        public void WarnsOnTheMapWhenTheProgramIsNotInstalledOrTheDataModelIsMissing()
        {
            // An empty temporary folder given as the install location, in which nothing can be
            // found.
            string empty = Path.Combine(Path.GetTempPath(), "157-no-ssa");
            Directory.CreateDirectory(empty);
            InstallAt(empty);
            Assert.Equal(new[] { "WarnMessage_SSANotInstall" }, RunCommand(FormScript.SampleDatabase("157-ssa")).Messages);

            // Restores the real install folder so the second case gets past the install check and
            // reaches the data model check, which fails because TB_DATAMODEL has no rows.
            InstallAt(Bin);
            string database = FormScript.SampleDatabase("157-no-model");
            FormScript.Execute(database, "DELETE FROM TB_DATAMODEL");
            Assert.Equal(new[] { "WarnMessage_NotValidDocument" }, RunCommand(database).Messages);
        }

        [Fact]
        public void ACommandErrorGoesToTheExceptionDialogAndNotToTheCaller()
        {
            string database = FormScript.SampleDatabase("157-broken");
            // Dropping the table, rather than emptying it, makes the command fail with a SQLite
            // error instead of a warning.
            FormScript.Execute(database, "DROP TABLE TB_DATAMODEL");
            string shown = null;
            FormScript script = new FormScript();
            // Handles the first shown form whose type is named Dialog: keeps its MessageLabel text
            // and presses ContinueButton so the command can return.
            script.On("Dialog", f =>
            {
                shown = FormScript.Find<System.Windows.Forms.Label>(f, "MessageLabel").Text;
                FormScript.Click(f, "ContinueButton");
            });
            // If the error reached the caller instead of the dialog, Run would rethrow it and fail
            // the test here.
            script.Run(() => RunCommand(database));

            Assert.Contains("no such table: TB_DATAMODEL", shown);
        }
    }
}
