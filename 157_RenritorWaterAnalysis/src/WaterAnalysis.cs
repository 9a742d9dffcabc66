/*
 * Adds a map command that launches an external SSA application for the open document. On load, the
 * plug-in takes the connection's map logic, or creates one with a null context if none exists, and
 * registers the commands object; on unload it unregisters it. When run, the command checks in
 * order that the document has the required data model code, that an install path is found in the
 * registry and the executable exists, and what kind of connection is open. It then starts the
 * application with arguments built for that connection type. Warnings go to the map through
 * WriteMessage.
 */
using JetBrains.Annotations;
using Renritor.CommandRegistry.API;
using Renritor.CommandRegistry.API.Util;
using Renritor.Data;
using Renritor.Data.Provider;
using Renritor.Exception;
using Renritor.ExceptionDialog;
using Renritor.Forms;
using Renritor.Map;
using Renritor.WaterAnalysis.Properties;
using Microsoft.Win32;
using System.Diagnostics;
using System.IO;

namespace Renritor.WaterAnalysis
{
    public class WaterAnalysis : DocumentPlugIn
    {
        #region Variables

        SSAMapCommands commands;

        #endregion

        #region Framework methods

        public override void OnLoad(object sender, System.EventArgs e)
        {
            base.OnLoad(sender, e);

            // The connection's own map logic is reused when present; only when it returns null is
            // a new one created with a null context.
            MapLogic mapLogic = Document.Connection.GetMapLogic() ?? MapLogicService.GetInstance().CreateMapLogic((IMapLogicContext)null, Document.Connection);

            commands = new SSAMapCommands(Document, mapLogic);
            commands.RegisterMapCommands();
        }

        public override void OnUnload(object sender, System.EventArgs e)
        {
            // Relies on OnLoad having assigned commands; it unregisters the same instance that
            // OnLoad registered.
            commands.UnRegisterMapCommands();

            base.OnUnload(sender, e);
        }

        #endregion

    }
    internal class SSAMapCommands : DocumentMapCommands
    {
        #region Public variables

        /// <summary>
        /// Command identifier passed to the TBCommand attribute; the display text comes from the
        /// resource key Resources.KeyNames.MapCommandLaunchSSA, which is a different string.
        /// </summary>
        public const string MapCommandLaunchSSA = "MapStartSSA";

        #endregion

        #region Local variables

        /// <summary>
        /// Data model code the document's connection must contain for LaunchSSA to proceed.
        /// </summary>
        private const string WW_MAIN_DMCODE = "2.2.0";

        MapLogic map;

        private readonly string REG_KEY_LOCATION = "Location";
        private readonly string APP_NAME = "StormSanitary.exe";

        #endregion

        #region Constructor

        internal SSAMapCommands(Document document, MapLogic mapLogic)
            : base(document)
        {
            map = mapLogic;
        }

        #endregion

        [UsedImplicitly, TBCommand(MapCommandLaunchSSA, Resources.KeyNames.MapCommandLaunchSSA,
            TBCommandFlags.None, @"{619A6EB6-E2E8-4DFF-BD2D-E11E3D3788C0}",
            MapCommandFlags.DisplyInToolbar, false)]
        public void LaunchSSA([CanBeNull] params object[] parameters)
        {
            // Each failed check writes a warning to the map and returns before any process is
            // started.
            if (!isValidDocument())
            {
                ShowMessageToUser(Resources.WarnMessage_NotValidDocument);
                return;
            }

            string applicationPath = getSSAApplicationPath();
            // An empty path means the registry key or its Location value was missing; a non-empty
            // path can still point to a file that is not present.
            if (string.IsNullOrEmpty(applicationPath) || !File.Exists(applicationPath))
            {
                ShowMessageToUser(Resources.WarnMessage_SSANotInstall);
                return;
            }

            // Command parameters
            string commandParameter = string.Empty;

            // Oracle connection check
            if (Document.Connection.Identifier is ConnectionIdentifier.Oracle)
            {
                // Launch appcation parameters
                commandParameter = getOracleConnectionParameters(Document.Connection.TBSysConnection.Identifier as ConnectionIdentifier.Oracle);
            }
            // SQLite connection check
            else if (Document.Connection.Identifier is ConnectionIdentifier.SQLite)
            {
                // A SQLite connection passes only the database type and connection string, with no
                // password, document or job arguments.
                commandParameter = getSQLiteConnectionParameters(Document.Connection.Identifier as ConnectionIdentifier.SQLite);
            }
            else
            {
                // Any connection type other than Oracle or SQLite throws here, so no process is
                // started.
                throw new ConnectionIdentiferException("Unknow connection identifier", Document.Connection.Identifier.DatabaseType);
            }

            ProcessStartInfo applicationInfo = new ProcessStartInfo(applicationPath);
            applicationInfo.Arguments = commandParameter;

            // Start SSA application
            Process.Start(applicationInfo);
        }

        protected override void UnhandledException(UnhandledExceptionEventArgs args)
        {
            // Cancellations are marked handled, so no dialog appears; every other exception is
            // shown in the exception dialog.
            if (args.Exception is Exception.OperationCanceledException)
            {
                args.Handled = true;
            }
            else
                Dialog.ShowExceptionDialog(args.Exception);
        }

        /// <summary>
        /// Checking has confirm Water Office data model
        /// </summary>
        /// <returns></returns>
        private bool isValidDocument()
        {
            // Valid only when the connection's data model codes contain a key equal to 2.2.0.
            return Document.Connection.DataModelCodes.ContainsKey(new DMCodeNumber(WW_MAIN_DMCODE));
        }

 

        /// <summary>
        /// Find SSA application path by register key
        /// </summary>
        /// <returns></returns>
        private string getSSAApplicationPath()
        {
            string applicationFilePath = string.Empty;

            // The native registry path is tried first; the WOW6432Node path is the fallback where
            // the key sits under the 32-bit view.
            RegistryKey ssaKey = Registry.LocalMachine.OpenSubKey("Software\\Autodesk\\SSA\\R6.0");
            if (ReferenceEquals(null, ssaKey))
            {
                ssaKey = Registry.LocalMachine.OpenSubKey("Software\\WOW6432Node\\Autodesk\\SSA\\R6.0");
            }

            if (!ReferenceEquals(null, ssaKey))
            {
                // The using block closes whichever registry key was opened once its value has been
                // read.
                using (ssaKey)
                {
                    // Convert.ToString turns a missing value into an empty string, which leaves
                    // the result empty.
                    string ssaPath = System.Convert.ToString(ssaKey.GetValue(REG_KEY_LOCATION));
                    if (!string.IsNullOrEmpty(ssaPath))
                    {
                        // For example, a Location of C:\SSA gives C:\SSA\StormSanitary.exe.
                        applicationFilePath = Path.Combine(ssaPath, APP_NAME);
                    }
                }
            }

            return applicationFilePath;
        }
        private void ShowMessageToUser([NotNull] string message)
        {
            if (message == null) throw new System.ArgumentNullException(nameof(message));
          
            // Single and double quotes get a backslash and CRLF pairs are removed, so "it's"
            // becomes "it\'s" and the message stays on one line.
            message = message.Replace("'", @"\'")
                .Replace(@"""", @"\""")
                .Replace("\r\n", string.Empty);

            map.WriteMessage(message);
        }

        /// <summary>
        /// Create Parameters for SSA application
        /// </summary>
        /// <param name="SysConnId"></param>
        /// <returns></returns>
        private string getOracleConnectionParameters(ConnectionIdentifier.Oracle SysConnId)
        {
            // The password is encrypted before it is placed on the command line as the -p
            // argument.
            string pw = Renritor.Data.Util.Cryptography.Encrypt(SysConnId.Password);

            // User (-u) and selected job ID (-j) are added only when jobs are enabled and the Jobs
            // collection is not null; otherwise four arguments are passed.
            if (Document.Connection.IsJobEnabled && (Document.Connection.Jobs != null))
            {
                string format = @"-db ""{0}"" -conn ""{1}"" -p ""{2}"" -d ""{3}"" -u ""{4}"" -j ""{5}""";
                return string.Format(format, SysConnId.DatabaseType, SysConnId.SafeConnectionString, pw, Document.Id, Document.Connection.TBSysConnection.SelectedUser.Name, Document.Connection.Jobs.Selected.ID);
            }
            else
            {
                string format = @"-db ""{0}"" -conn ""{1}"" -p ""{2}"" -d ""{3}""";
                return string.Format(format, SysConnId.DatabaseType, SysConnId.SafeConnectionString, pw, Document.Id);
            }
        }
        private string getSQLiteConnectionParameters(ConnectionIdentifier.SQLite connIdentifierr)
        {
            string format = @"-db ""{0}"" -conn ""{1}""";
            return string.Format(format, connIdentifierr.DatabaseType, connIdentifierr.SafeConnectionString);
        }
    }
}
