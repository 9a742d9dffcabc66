using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Mono.Data.Sqlite;
using Xunit;

namespace Renritor.TestSupport
{
    /// <summary>
    /// Drives the windows a program opens as a user would: each step waits until a form of its
    /// type is shown, then acts on it. Message boxes no step waits for are read and closed. A
    /// step left waiting longer than the timeout closes every form, so a broken job fails the
    /// test instead of hanging it. Shared by the tests of the second product's programs.
    /// </summary>
    internal sealed class FormScript
    {
        private readonly Queue<KeyValuePair<string, Action<Form>>> steps = new Queue<KeyValuePair<string, Action<Form>>>();
        private readonly Timer timer = new Timer { Interval = 100 };
        private readonly HashSet<Form> seen = new HashSet<Form>();
        private int waited;
        private bool posted;
        private System.Exception failure;
        public readonly List<string> Messages = new List<string>();
        public bool TimedOut;

        public FormScript()
        {
            timer.Tick += Tick;
        }

        public FormScript On(string formType, Action<Form> act)
        {
            steps.Enqueue(new KeyValuePair<string, Action<Form>>(formType, act));
            return this;
        }

        public void Run(Action program)
        {
            timer.Start();
            try
            {
                program();
            }
            finally
            {
                timer.Stop();
                foreach (Form form in seen.Where(f => !f.IsDisposed))
                    form.Dispose();
            }
            if (failure != null)
                throw new InvalidOperationException("A step failed", failure);
            TimedOut = steps.Count > 0;
        }

        private void Tick(object sender, EventArgs e)
        {
            List<Form> shown = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList();
            seen.UnionWith(shown);
            Form target = steps.Count == 0 ? null : shown.LastOrDefault(f => f.GetType().Name == steps.Peek().Key);
            Form box = shown.LastOrDefault(f => f.GetType().Name == "MessageBoxForm");
            if (posted)
                return;
            if (target != null)
            {
                waited = 0;
                // Run outside the tick: an action may open a modal window that later steps must reach.
                Action<Form> act = steps.Dequeue().Value;
                posted = true;
                target.BeginInvoke((MethodInvoker)delegate
                {
                    posted = false;
                    try
                    {
                        act(target);
                    }
                    catch (System.Exception ex)
                    {
                        failure = ex;
                        steps.Clear();
                        CloseAll();
                    }
                });
            }
            else if (box != null)
            {
                Messages.Add(string.Join(" ", Texts(box)));
                box.Close();
            }
            else if (++waited > 300)
            {
                CloseAll();
            }
        }

        private static void CloseAll()
        {
            foreach (Form form in Application.OpenForms.Cast<Form>().Reverse().ToList())
                form.Close();
        }

        private static IEnumerable<string> Texts(Control control)
        {
            FieldInfo field = control.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            if (field != null)
                yield return (string)field.GetValue(control);
            foreach (Control child in control.Controls)
                foreach (string text in Texts(child))
                    yield return text;
        }

        public static T Find<T>(Form form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true).Single();
        }

        public static void Type(Form form, string name, string text)
        {
            Find<Control>(form, name).Text = text;
        }

        public static void Click(Form form, string name)
        {
            Find<Button>(form, name).PerformClick();
        }

        /// <summary>The event id of the first control of a web forms page the pattern finds (GUID marks the id).</summary>
        public static string Event(string page, string pattern)
        {
            Match match = Regex.Match(page, pattern.Replace("GUID", "WebFormsEvent\\(&quot;([0-9a-f-]+)&quot;"));
            Assert.True(match.Success, pattern + " not in " + page);
            return match.Groups[1].Value;
        }

        /// <summary>The names of a web forms page's text boxes, in their order.</summary>
        public static string[] TextBoxes(string page)
        {
            return Regex.Matches(page, "<input type='text' name='([0-9a-f-]+)'").Cast<Match>().Select(m => m.Groups[1].Value).ToArray();
        }

        /// <summary>A fresh copy of the product's sample database (Renritor/sample/renritor.sql) under the temporary folder.</summary>
        public static string SampleDatabase(string name)
        {
            string file = Path.Combine(Path.GetTempPath(), name + ".db");
            File.Delete(file);
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + file))
            {
                connection.Open();
                using (IDbCommand command = connection.CreateCommand())
                {
                    // One statement a command: Mono's SQLite provider now and then misparses the rest of a long script.
                    foreach (string statement in File.ReadAllText(Path.Combine(Path.GetDirectoryName(typeof(FormScript).Assembly.Location), "renritor.sql")).Split(new[] { ";\n" }, StringSplitOptions.None))
                    {
                        if (!statement.Split('\n').Any(line => line.Trim().Length > 0 && !line.TrimStart().StartsWith("--")))
                            continue;
                        command.CommandText = statement;
                        command.ExecuteNonQuery();
                    }
                }
            }
            return file;
        }

        /// <summary>Runs SQL of the test's own on a database.</summary>
        public static void Execute(string database, string sql)
        {
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + database))
            {
                connection.Open();
                using (IDbCommand command = connection.CreateCommand())
                {
                    command.CommandText = sql;
                    command.ExecuteNonQuery();
                }
            }
        }
    }
}
