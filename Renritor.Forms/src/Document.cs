using System;
using System.Collections.Generic;
using Renritor.CommandRegistry.API;
using Renritor.Data;
using Renritor.Data.Sys;
using UnhandledExceptionEventArgs = Renritor.CommandRegistry.API.UnhandledExceptionEventArgs;

namespace Renritor.Forms
{
    /// <summary>
    /// An open workspace: its data connection, the document plug-ins it lists (created by type
    /// name, loaded in order, unloaded in reverse) and the commands they register.
    /// </summary>
    public class Document
    {
        private readonly List<DocumentPlugIn> plugIns = new List<DocumentPlugIn>();

        public Document(Workspace workspace, TBConnection connection)
        {
            Workspace = workspace;
            Connection = connection;
            Commands = new Renritor.CommandRegistry.API.CommandRegistry();
        }

        public Workspace Workspace { get; private set; }

        /// <summary>The document's id: its workspace's.</summary>
        public long Id
        {
            get { return Workspace.Id; }
        }

        public string Name
        {
            get { return Workspace.Name; }
        }

        public TBConnection Connection { get; private set; }

        /// <summary>The open document's own id, new each time a workspace is opened (the web pages name documents by it).</summary>
        public string Guid { get; } = System.Guid.NewGuid().ToString();

        public Renritor.CommandRegistry.API.CommandRegistry Commands { get; private set; }

        public IList<DocumentPlugIn> PlugIns
        {
            get { return plugIns.AsReadOnly(); }
        }

        internal void Load()
        {
            foreach (string typeName in Workspace.PlugIns)
            {
                Type type = Type.GetType(typeName, true);
                DocumentPlugIn plugIn = (DocumentPlugIn)Activator.CreateInstance(type);
                plugIn.Document = this;
                plugIns.Add(plugIn);
                plugIn.OnLoad(this, EventArgs.Empty);
            }
        }

        internal void Close()
        {
            for (int i = plugIns.Count - 1; i >= 0; i--)
                plugIns[i].OnUnload(this, EventArgs.Empty);
            plugIns.Clear();
        }
    }

    /// <summary>A plug-in a workspace loads into its document.</summary>
    public abstract class DocumentPlugIn
    {
        public Document Document { get; internal set; }

        public virtual void OnLoad(object sender, EventArgs e)
        {
        }

        public virtual void OnUnload(object sender, EventArgs e)
        {
        }
    }

    /// <summary>
    /// A document's map commands: the [TBCommand] methods of a subclass, registered in the
    /// document's commands; an exception a command throws comes to <see cref="UnhandledException"/>.
    /// </summary>
    public abstract class DocumentMapCommands
    {
        protected DocumentMapCommands(Document document)
        {
            Document = document;
        }

        public Document Document { get; private set; }

        public void RegisterMapCommands()
        {
            Document.Commands.Register(this, UnhandledException);
        }

        public void UnRegisterMapCommands()
        {
            Document.Commands.Unregister(this);
        }

        /// <summary>Shows the exception in the exception dialog; a subclass may handle it otherwise.</summary>
        protected virtual void UnhandledException(UnhandledExceptionEventArgs args)
        {
            Renritor.ExceptionDialog.Dialog.ShowExceptionDialog(args.Exception);
            args.Handled = true;
        }
    }
}
