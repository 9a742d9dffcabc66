using System;
using System.Collections.Generic;
using Renritor.Data.Provider;
using Renritor.Data.Sys;

namespace Renritor.Forms
{
    /// <summary>
    /// The product's application logic of one session: signs a user in on the system
    /// connection, opens one of its workspaces as the document and closes it again.
    /// </summary>
    public partial class Application : IDisposable
    {
        private static readonly log4net.ILog logger = log4net.LogManager.GetLogger(typeof(Application));

        public Application()
        {
            InitErrors = new InitErrors();
        }

        /// <summary>The system connection of the signed-in user; null before sign-in.</summary>
        public SysConnection Connection { get; private set; }

        /// <summary>The open workspace and its document; null when none is open.</summary>
        public Workspace Workspace { get; private set; }

        public Document Document { get; private set; }

        /// <summary>Why the last workspace failed to open.</summary>
        public InitErrors InitErrors { get; private set; }

        /// <summary>Signs the user in; throws <see cref="LoginException"/> (or the database's error) on failure.</summary>
        public void Login(ConnectionIdentifier identifier, string userName, string password)
        {
            SysConnection connection = new SysConnection(identifier);
            try
            {
                connection.Open();
                connection.SetSelectedUser(userName, password);
            }
            catch
            {
                connection.Dispose();
                throw;
            }
            Logout();
            Connection = connection;
            Services.RegisterService(new Renritor.Display.Settings.DisplaySettings(connection), true, true);
            logger.Info("Signed in: " + userName);
        }

        public void Logout()
        {
            CloseWorkspace();
            if (Connection != null)
                Connection.Dispose();
            Connection = null;
        }

        /// <summary>
        /// Opens the named workspace (closing the open one) and loads its document plug-ins;
        /// false with <see cref="InitErrors"/> filled when it fails.
        /// </summary>
        public bool OpenWorkspace(string name)
        {
            InitErrors.Clear();
            CloseWorkspace();
            Workspace workspace = Connection.Workspaces[name];
            if (workspace == null)
            {
                InitErrors.Add("No workspace named " + name);
                return false;
            }
            Document document = new Document(workspace, new Renritor.Data.TBConnection(Connection)) { Application = this };
            if (MapInterface != null) Renritor.Map.MapLogicService.GetInstance().CreateMapLogic(MapInterface, document.Connection);
            try
            {
                document.Load();
            }
            catch (System.Exception e)
            {
                logger.Error("Opening workspace " + name, e);
                InitErrors.Add(e.Message);
                document.Close();
                return false;
            }
            Workspace = workspace;
            Document = document;
            workspace.Documents.Add(new Renritor.Data.Sys.WorkspaceDocument(document.Name, document.Connection));
            return true;
        }

        public void CloseWorkspace()
        {
            if (Document != null)
            {
                OnWorkspaceClosing();
                Workspace.Documents.Clear();
                Document.Close();
            }
            Document = null;
            Workspace = null;
        }

        public void Dispose()
        {
            Logout();
        }
    }

    /// <summary>The errors met while opening a workspace.</summary>
    public class InitErrors : List<string>
    {
        public string Description
        {
            get { return string.Join(Environment.NewLine, ToArray()); }
        }
    }
}
