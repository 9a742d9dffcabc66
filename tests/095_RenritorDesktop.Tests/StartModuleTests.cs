/*
 * Drives the desktop program's StartModule.Main through a FormScript, whose On handlers act on
 * windows by name: they sign in as admin, then either open the first workspace or read the status
 * of a refused sign-in. The static constructor points XDG_DATA_HOME at a cleared temporary folder
 * before any test runs, so the metrics file the first test reads is the one this process's runs
 * write.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using Renritor.TestSupport;
using Xunit;

namespace Renritor.Desktop.Tests
{
    /// <summary>The desktop program from its start: the startup window signs in, lists the workspaces and opens one.</summary>
    public class StartModuleTests
    {
        /// <summary>
        /// One fixed folder, cleared once per test process rather than per test, so both tests
        /// share it.
        /// </summary>
        private static readonly string DataHome = Path.Combine(Path.GetTempPath(), "095-data");

        static StartModuleTests()
        {
            // The product's log and metrics go under the user's local data folder: a fresh one per run.
            if (Directory.Exists(DataHome))
                Directory.Delete(DataHome, true);
            // Mono resolves the local application data folder from XDG_DATA_HOME, which puts the
            // product's files under DataHome.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", DataHome);
        }

        private static void SignIn(FormScript script, string database, string password)
        {
            script.On("Application", f =>
            {
                FormScript.Type(f, "DatabaseTextBox", database);
                FormScript.Type(f, "UserTextBox", "admin");
                FormScript.Type(f, "PasswordTextBox", password);
                FormScript.Click(f, "SignInButton");
            });
        }

        [Fact]
        public void SignsInOpensTheChosenWorkspaceAndCountsTheRun()
        {
            string database = FormScript.SampleDatabase("095-desktop");
            string workspaces = null, title = null;
            FormScript script = new FormScript();
            SignIn(script, database, "renritor");
            // Two handlers on "Application" are chained: the first signs in, and this one works on
            // the workspace list that follows.
            script.On("Application", f =>
                {
                    ListBox list = FormScript.Find<ListBox>(f, "WorkspaceListBox");
                    workspaces = string.Join(",", list.Items.Cast<object>());
                    // Index 0 is Overview, the title later expected on the document window.
                    list.SelectedIndex = 0;
                    FormScript.Click(f, "OpenButton");
                })
                .On("DocumentWindow", f =>
                {
                    title = f.Text;
                    f.Close();
                })
                .On("Application", f => f.Close());
            string metrics = Path.Combine(DataHome, "Renritor", "metrics.xml");
            // The count is read before the run. With no file yet it counts as 0, and the run must
            // leave 1.
            int runs = File.Exists(metrics) ? (int)XDocument.Load(metrics).Root.Element("Product").Attribute("runs") : 0;
            // Starting at −1 makes a Main that never assigns the code fail the exit code check.
            int exitCode = -1;
            script.Run(() => exitCode = StartModule.Main(new string[0]));

            Assert.False(script.TimedOut);
            Assert.Equal(0, exitCode);
            Assert.Equal("Overview,Wastewater", workspaces);
            Assert.Equal("Overview", title);
            XElement product = XDocument.Load(metrics).Root.Element("Product");
            Assert.Equal("Renritor", (string)product.Attribute("name"));
            Assert.Equal(runs + 1, (int)product.Attribute("runs"));
        }

        [Fact]
        public void AWrongPasswordListsNoWorkspace()
        {
            string database = FormScript.SampleDatabase("095-desktop");
            string status = null;
            // Starting true makes the later false check prove the list was read as disabled.
            bool listEnabled = true;
            FormScript script = new FormScript();
            SignIn(script, database, "wrong");
            script.On("Application", f =>
            {
                status = FormScript.Find<Label>(f, "StatusLabel").Text;
                listEnabled = FormScript.Find<ListBox>(f, "WorkspaceListBox").Enabled;
                f.Close();
            });
            script.Run(() => StartModule.Main(new string[0]));

            Assert.False(script.TimedOut);
            Assert.Equal("Unknown user name or wrong password: admin", status);
            Assert.False(listEnabled);
        }
    }
}
