/*
 * Tests of web forms fly-ins and their controls. TestFlyIn builds a tree whose root loads its
 * child on demand, plus a text box, a label, two buttons and a form that reports its dialog
 * result. It stores itself in the static Last so tests can reach the instance the web client made.
 * FlyInTests signs a WebApp in to a sample database and has it create WorkspaceOpening, which
 * opens the Wastewater workspace. Each Request then names TestFlyIn in the page session, posts
 * form values, executes the page and returns the HTML. The remaining tests drive TreeNode,
 * TreeView, ListBox and ToolStrip directly through OnWebEvent and rendering.
 */
using System;
using System.Text.RegularExpressions;
using Renritor.Data.Provider;
using Renritor.Forms;
using Renritor.Forms.Events;
using Renritor.Forms.FlyIns;
using Renritor.Forms.Logic;
using Renritor.Forms.UserControls.ToolStripWeb;
using Renritor.Forms.WebClient;
using Renritor.TestSupport;
using Xunit;
using Page = Renritor.Forms.Web.Page;

namespace Renritor.Forms.Tests
{
    /// <summary>A fly-in of the kind the plot library is: a tree loaded node by node, a list, a text box, buttons and a tool strip.</summary>
    public class TestFlyIn : DocumentFlyIn
    {
        /// <summary>
        /// Set by each constructor, so it points at the latest instance. The first test asserts
        /// that a later request reuses that same instance.
        /// </summary>
        public static TestFlyIn Last;
        public readonly TreeView Tree = new TreeView();
        public readonly TextBox Name = new TextBox { Location = new System.Drawing.Point(0, 200) };
        public readonly Label Echo = new Label();
        public readonly Button Copy = new Button { Text = "Copy" };
        public readonly Button ShowForm = new Button { Text = "Form" };
        public TreeNode Root;
        /// <summary>
        /// Starts empty and receives the dialog result as text, e.g. "OK", when the shown form is
        /// confirmed.
        /// </summary>
        public string Confirmed = string.Empty;

        public TestFlyIn()
        {
            Last = this;
            Text = "Test";
            Controls.Add(Tree);
            Controls.Add(Name);
            Controls.Add(Echo);
            Controls.Add(Copy);
            Controls.Add(ShowForm);
            // The root is built at InitComplete because its text comes from Document.Name. For the
            // sample workspace that is "Wastewater", which the test finds as "Child of Wastewater"
            // after expanding.
            InitComplete += delegate
            {
                // ForceHadChildren makes the unloaded root render as expandable (the ">+<" link)
                // before it has any nodes.
                Root = new TreeNode { Text = Document.Name, ForceHadChildren = true, Clickable = true };
                Root.LazyLoad += delegate
                {
                    Root.Nodes.Add(new TreeNode { Text = "Child of " + Root.Text });
                    // Marking the node loaded is what keeps LazyLoad from running again on the
                    // next expand.
                    Root.IsLoaded = true;
                };
                Root.Click += delegate { Tree.SelectedNode = Root; };
                Tree.Nodes.Add(Root);
            };
            // Reads Name.Text when the click is handled, so a value posted in the same request
            // shows up in Echo.
            Copy.Click += delegate { Echo.Text = "Echo: " + Name.Text; };
            ShowForm.Click += delegate
            {
                DocumentForm form = new DocumentForm(Document) { Text = "A form" };
                Button ok = new Button { Text = "OK" };
                // Closing with OK raises Confirmed with that result, which the handler below
                // stores as text.
                ok.Click += delegate { form.Close(System.Windows.Forms.DialogResult.OK); };
                form.Controls.Add(ok);
                form.Confirmed += (sender, e) => Confirmed = e.Result.ToString();
                form.Show();
            };
        }
    }

    /// <summary>Opens the sample Wastewater workspace in the web client's application.</summary>
    public class WorkspaceOpening : ApplicationLogic
    {
        /// <summary>
        /// Opens the workspace as soon as the web client creates this logic, failing with the init
        /// errors' description if that does not work.
        /// </summary>
        public WorkspaceOpening(Application application)
            : base(application)
        {
            Assert.True(application.OpenWorkspace("Wastewater"), application.InitErrors.Description);
        }
    }

    public class FlyInTests : IDisposable
    {
        /// <summary>
        /// Each test gets its own client, and Dispose logs it out.
        /// </summary>
        private readonly WebApp client = new WebApp();

        public void Dispose()
        {
            client.WebLogOut();
        }

        /// <summary>Shows the test fly-in for one request: posted values (an event among them) in, its page out.</summary>
        private string Request(params string[] form)
        {
            client.WebClearPageData();
            client.WebSetPageSession("ExclusiveDocumentFlyInFullName", typeof(TestFlyIn).FullName);
            for (int i = 0; i + 1 < form.Length; i += 2)
                client.WebSetPageForm(form[i], form[i + 1]);
            client.WebExecute();
            return client.WebGetPageResponse();
        }

        private void SignIn()
        {
            string database = FormScript.SampleDatabase("forms-flyin");
            // WebLogin returns an empty string on success, which is asserted so a failed sign-in
            // stops the test here.
            Assert.Equal(string.Empty, client.WebLogin("sid", new ConnectionIdentifier.SQLite(database), "guest", "guest", "", "127.0.0.1", null, "test", "", "", false, false));
            // The client creates WorkspaceOpening from its assembly path and type name, which
            // opens the workspace.
            client.WebCreateInstance(typeof(WorkspaceOpening).Assembly.Location, typeof(WorkspaceOpening).FullName);
        }

        [Fact]
        public void TheWebClientShowsTheFlyInWithItsControlsAndHandsTheirEventsBack()
        {
            SignIn();
            // A request with no posted fields just renders the fly-in, creating TestFlyIn.
            string page = Request();
            TestFlyIn flyIn = TestFlyIn.Last;
            Assert.Contains("<div class='FlyInCaption'>Test</div>", page);
            Assert.Contains("<input type='button' value='Copy'", page);
            // The node not loaded shows as one to expand; expanding it loads its child first.
            Assert.Contains(">+</a>", page);
            Assert.DoesNotContain("Child of Wastewater", page);
            // An Expand event aimed at the root by its Guid runs LazyLoad before the page is
            // rendered.
            page = Request("EventGuid", flyIn.Root.Guid, "EventValue", "Expand");
            Assert.Same(flyIn, TestFlyIn.Last);
            Assert.Contains("Child of Wastewater", page);

            // The text typed comes with the click, before the click is handled.
            page = Request("EventGuid", flyIn.Copy.Guid, "EventValue", "", flyIn.Name.Guid, "Sewer 1");
            Assert.Contains("<span>Echo: Sewer 1</span>", page);
            Assert.Contains("value='Sewer 1'", page);

            // A form shows over the fly-in until it is closed; its result goes to its listeners.
            page = Request("EventGuid", flyIn.ShowForm.Guid, "EventValue", "");
            Assert.Contains("<div class='DocumentFormCaption'>A form", page);
            // Pulls the OK button's event id from its WebFormsEvent(&quot;...&quot;) call in the
            // rendered page.
            string ok = Regex.Match(page, "value='OK'[^>]*WebFormsEvent\\(&quot;([0-9a-f-]+)&quot;").Groups[1].Value;
            page = Request("EventGuid", ok, "EventValue", "");
            Assert.Equal("OK", flyIn.Confirmed);
            Assert.DoesNotContain("DocumentFormCaption", page);
        }

        [Fact]
        public void ACustomContentEventWritesTheWholeAnswer()
        {
            SignIn();
            // The handler replaces the whole response with three bytes of image/png.
            WebCustomContentEvent picture = new WebCustomContentEvent();
            picture.Execute += (sender, e) =>
            {
                e.page.ResponseContentType = "image/png";
                e.page.BinaryWrite(new byte[] { 1, 2, 3 });
            };
            client.WebClearPageData();
            // The event id is sent in the query string, not in the posted form.
            client.WebSetPageQueryString("EventGuid", picture.Guid);
            client.WebExecute();
            Assert.Equal("image/png", client.WebGetPageResponseContentType());
            Assert.Equal(new byte[] { 1, 2, 3 }, client.WebGetPageBinaryResponse());
        }

        [Fact]
        public void ANodeIsLoadedOnceAndOnlyAClickableNodeAnswersAClick()
        {
            // A node used alone, outside any tree.
            TreeNode node = new TreeNode { ForceHadChildren = true };
            int loads = 0, clicks = 0;
            node.LazyLoad += delegate { loads++; node.Nodes.Add(new TreeNode()); node.IsLoaded = true; };
            node.Click += delegate { clicks++; };
            // Expand, Collapse, Expand loads only once and leaves the node expanded, with the
            // loaded child's ParentNode set.
            node.OnWebEvent("Expand");
            node.OnWebEvent("Collapse");
            node.OnWebEvent("Expand");
            Assert.Equal(1, loads);
            Assert.True(node.Expanded);
            Assert.Same(node, node.Nodes[0].ParentNode);
            // Not yet clickable, so this click is ignored and clicks stays 0.
            node.OnWebEvent("Click");
            Assert.Equal(0, clicks);
            node.Clickable = true;
            node.OnWebEvent("Click");
            Assert.Equal(1, clicks);

            TreeView tree = new TreeView();
            int sets = 0;
            tree.SelectedNodeSet += delegate { sets++; };
            tree.SelectedNode = node;
            // Setting the same node again still raises SelectedNodeSet, so the count is 2.
            tree.SelectedNode = node;
            Assert.Equal(2, sets);
        }

        [Fact]
        public void AListChoiceAndAToolStripClickComeBackOnlyFromEnabledControls()
        {
            ListBox list = new ListBox { AllowSelectionChangedEvent = true };
            list.Items.Add("1:500", "1:500", 500);
            list.Items.Add("1:1000", "1:1000", 1000);
            object chosen = null;
            list.SelectionChanged += (sender, e) => chosen = list.Items.SelectedTag;
            Assert.Null(list.Items.SelectedTag);
            // The event value names the item "1:1000", and SelectedTag becomes its tag 1000.
            list.OnWebEvent("1:1000");
            Assert.Equal(1000, chosen);
            list.Enabled = false;
            // A disabled list ignores the event, and the selection stays at 1000.
            list.OnWebEvent("1:500");
            Assert.Equal(1000, list.Items.SelectedTag);

            ToolStrip strip = new ToolStrip();
            ToolStripButton button = new ToolStripButton { Text = "Preview" };
            // A button with WebClickCode renders that script ("Print();return false;") and
            // registers no event target.
            ToolStripButton script = new ToolStripButton { Text = "Print", WebClickCode = "Print()" };
            int clicks = 0;
            button.Clicked += delegate { clicks++; };
            strip.Items.Add(button);
            strip.Items.Add(script);
            Page page = new Page(new System.Collections.Generic.Dictionary<string, string>(), new System.Collections.Generic.Dictionary<string, string>(), false);
            strip.Gui.Render(page);
            Assert.True(page.Targets.ContainsKey(button.Guid));
            Assert.False(page.Targets.ContainsKey(script.Guid));
            Assert.Contains("Print();return false;", page.Text);
            // Calling the registered target directly raises Clicked once.
            page.Targets[button.Guid].OnWebEvent(string.Empty);
            Assert.Equal(1, clicks);

            // A disabled strip registers no targets at all when rendered.
            strip.Enabled = false;
            page = new Page(new System.Collections.Generic.Dictionary<string, string>(), new System.Collections.Generic.Dictionary<string, string>(), false);
            strip.Gui.Render(page);
            Assert.Empty(page.Targets);
        }
    }
}
