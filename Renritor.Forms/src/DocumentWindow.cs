/*
 * Mirrors the document's command registry and the map logic's message list in a window. The
 * constructor copies the messages already written, then subscribes to both sources, and closing
 * the window unsubscribes. Each registry change rebuilds the whole tool strip, while messages are
 * appended one at a time.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Renritor.CommandRegistry.API;
using Renritor.Map;

namespace Renritor.Forms
{
    /// <summary>
    /// The window of an open document: a toolbar button for each map command shown in the
    /// toolbar (a click runs it through the document's commands) and the map's message line.
    /// </summary>
    public class DocumentWindow : Form
    {
        private readonly Document document;
        private readonly ToolStrip toolStrip = new ToolStrip { Name = "CommandToolStrip" };
        private readonly System.Windows.Forms.ListBox messagesListBox = new System.Windows.Forms.ListBox { Name = "MessagesListBox", Dock = DockStyle.Fill };
        private readonly MapLogic mapLogic;

        public DocumentWindow(Document document)
        {
            this.document = document;
            Text = document.Name;
            ClientSize = new Size(640, 360);
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add(messagesListBox);
            Controls.Add(toolStrip);

            // Same lookup as Document.Map: the connection's map logic, or a new one made for the
            // connection when it has none.
            mapLogic = document.Connection.GetMapLogic() ?? MapLogicService.GetInstance().CreateMapLogic(null, document.Connection);
            foreach (string message in mapLogic.Messages)
                messagesListBox.Items.Add(message);
            // Existing messages are copied first, so the handler only has to add the ones written
            // afterwards.
            mapLogic.MessageWritten += MapLogic_MessageWritten;
            document.Commands.Changed += Commands_Changed;
            FillToolStrip();
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // Detaching here stops the handlers from running for a closed window.
            mapLogic.MessageWritten -= MapLogic_MessageWritten;
            document.Commands.Changed -= Commands_Changed;
            base.OnFormClosed(e);
        }

        private void FillToolStrip()
        {
            // Clearing first makes each rebuild reflect the registry's current commands instead of
            // adding duplicate buttons.
            toolStrip.Items.Clear();
            foreach (RegisteredCommand command in document.Commands.Commands)
            {
                if ((command.Attribute.MapFlags & MapCommandFlags.DisplyInToolbar) == 0)
                    continue;
                // The name is captured in a local so each click delegate runs its own command
                // through the registry.
                string name = command.Name;
                ToolStripButton button = new ToolStripButton(command.Caption) { Name = name };
                button.Click += delegate { document.Commands.Execute(name); };
                toolStrip.Items.Add(button);
            }
        }

        private void Commands_Changed(object sender, EventArgs e)
        {
            FillToolStrip();
        }

        private void MapLogic_MessageWritten(object sender, EventArgs e)
        {
            // Only the last entry of Messages is added, since earlier ones are already listed.
            messagesListBox.Items.Add(mapLogic.Messages[mapLogic.Messages.Count - 1]);
        }
    }
}
