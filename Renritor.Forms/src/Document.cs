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
    public partial class Document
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
        /// <summary>The id of the workspace's document in the system database (TB_DOCUMENT); empty when it has none.</summary>
        public Guid Id
        {
            get
            {
                Renritor.Data.Sys.Document document = Connection.TBSysConnection.Documents.ForWorkspace(Workspace.Id);
                return document == null ? System.Guid.Empty : document.ID;
            }
        }

        /// <summary>Whether the document's plug-ins are loaded.</summary>
        public bool IsInitialized { get; private set; }

        /// <summary>The views the document opens with.</summary>
        public DocumentViews DocumentViews { get; } = new DocumentViews();

        /// <summary>The map logic of the document's connection, made on first use.</summary>
        public Renritor.Map.MapLogic Map
        {
            get { return Connection.GetMapLogic() ?? Renritor.Map.MapLogicService.GetInstance().CreateMapLogic(null, Connection); }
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
            IsInitialized = true;
        }

        internal void Close()
        {
            UnloadFlyIns();
            for (int i = plugIns.Count - 1; i >= 0; i--)
                plugIns[i].OnUnload(this, EventArgs.Empty);
            plugIns.Clear();
            IsInitialized = false;
        }
    }

    /// <summary>A plug-in a workspace loads into its document.</summary>
    /// <summary>The names of a document's views (its maps) to open.</summary>
    [Serializable]
    public class DocumentViews : List<string>
    {
    }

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
