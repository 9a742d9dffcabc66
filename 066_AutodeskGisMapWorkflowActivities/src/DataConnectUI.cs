// The map add-on's data-connect UI plug-ins (Autodesk.Gis.Map.DataConnect.UI) as the connect
// activity's parameter editor uses them. Each provider's
// plug-in edits the provider's connection parameters with the data-connect parameter grid
// (GenericProviderConnectionPlugin of the data-connect plug-ins) on a panel that also has the
// connection-name row and the connect button, which the workflow editor hides. The web-service
// panels have the server box and the ODBC panel the data source box the editor watches, and these
// three keep the log-in the editor hands them; their boxes and log-in go into the parameters under
// the provider's parameter names.
using System;
using System.Collections;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Gis.Map.DataConnect.Plugins;

namespace Autodesk.Gis.Map.DataConnect.UI
{
    public interface IDataConnectPlugin
    {
        string ProviderName { get; }
        Control PluginControl { get; }
    }

    public abstract class BaseDataConnectPlugin : IDataConnectPlugin, IDataConnectPluginHost
    {
        private IDataConnectConnectionPlugin parameters;
        private ConnectionControl control;

        public string ProviderName { get { return parameters == null ? null : parameters.ProviderName; } }

        /// <summary>The name typed in the connection-name row.</summary>
        public string ConnectionName { get { return ((ConnectionControl)PluginControl).Controls["textBoxConnectionName"].Text; } }

        /// <summary>None of these providers connects in two stages.</summary>
        public bool TwoStageConnect { get { return false; } }

        public Control PluginControl
        {
            get
            {
                if (control == null)
                    control = CreateControl();
                return control;
            }
        }

        protected virtual ConnectionControl CreateControl() { return new ConnectionControl(); }

        /// <summary>The parameter editor of the provider, a grid of its connection properties unless
        /// the plug-in brings its own.</summary>
        protected virtual IDataConnectConnectionPlugin CreateParameterEditor() { return new GenericProviderConnectionPlugin(); }

        /// <summary>Binds the plug-in to the provider: its parameter editor is made for the
        /// provider's connection properties and shown in the panel.</summary>
        public void Attach(string providerName, object host)
        {
            parameters = CreateParameterEditor();
            parameters.Attach(this);
            parameters.Initialize(providerName);
            ((ConnectionControl)PluginControl).SetParameterEditor(parameters.ClientControl);
        }

        object IDataConnectPluginHost.HostApplication { get { return Autodesk.AutoCAD.ApplicationServices.Application.QuadatorApplication; } }

        /// <summary>The name of the provider's password parameter; null when it has none.</summary>
        public string PasswordParameterKey
        {
            get
            {
                IDataConnectConnectionCredentials credentials = parameters as IDataConnectConnectionCredentials;
                return credentials == null || string.IsNullOrEmpty(credentials.PasswordParameterName) ? null : credentials.PasswordParameterName;
            }
        }

        /// <summary>The parameters with a value, by name; setting one gives each known name its value.</summary>
        public IDictionary ConnectionParameters
        {
            get
            {
                Hashtable values = new Hashtable();
                foreach (string name in parameters.ConnectionParameterNames ?? new string[0])
                {
                    string value = parameters.GetConnectionParameter(name);
                    if (!string.IsNullOrEmpty(value))
                        values[name] = value;
                }
                ((ConnectionControl)PluginControl).AddParameters(values);
                return values;
            }
            set
            {
                foreach (DictionaryEntry entry in value)
                    parameters.SetConnectionParameter((string)entry.Key, entry.Value == null ? null : entry.Value.ToString());
                ((ConnectionControl)PluginControl).ReadParameters(value);
            }
        }

        public IDictionary ConnectionParametersStageTwo
        {
            get { return ConnectionParameters; }
            set { ConnectionParameters = value; }
        }
    }

    /// <summary>The panel of a connection plug-in: connection name, parameter editor, connect button.</summary>
    public class ConnectionControl : UserControl
    {
        private readonly FlowLayoutPanel rows = new FlowLayoutPanel { Dock = DockStyle.Fill, FlowDirection = FlowDirection.TopDown, AutoSize = true };

        public ConnectionControl()
        {
            Controls.Add(new Label { Name = "labelConnectionName", Text = "Connection name:", AutoSize = true, Top = 40 });
            Controls.Add(new TextBox { Name = "textBoxConnectionName", Left = 120, Top = 40, Width = 200 });
            Controls.Add(new Button { Name = "buttonConnect", Text = "Connect", Top = 240 });
            rows.Top = 70;
            Controls.Add(rows);
        }

        internal void SetParameterEditor(Control editor)
        {
            rows.Controls.Clear();
            rows.Controls.Add(editor);
        }

        /// <summary>Adds what the panel itself holds to the parameters.</summary>
        protected internal virtual void AddParameters(IDictionary values) { }

        /// <summary>Shows the panel's own parameters among those given.</summary>
        protected internal virtual void ReadParameters(IDictionary values) { }
    }

    /// <summary>A panel with a box of its own for one parameter and the log-in handed to it.</summary>
    public abstract class LoginConnectionControl : ConnectionControl
    {
        private readonly Control box;
        private readonly string boxParameter, userParameter;

        protected LoginConnectionControl(Control box, string boxParameter, string userParameter)
        {
            this.box = box;
            this.boxParameter = boxParameter;
            this.userParameter = userParameter;
            box.Top = 10;
            box.Width = 300;
            Controls.Add(box);
        }

        public string UserName { get; set; }
        public string Password { get; set; }
        public bool RememberPassword { get; set; }

        protected internal override void AddParameters(IDictionary values)
        {
            if (!string.IsNullOrEmpty(box.Text))
                values[boxParameter] = box.Text;
            if (!string.IsNullOrEmpty(UserName))
                values[userParameter] = UserName;
            if (!string.IsNullOrEmpty(Password))
                values["Password"] = Password;
        }

        protected internal override void ReadParameters(IDictionary values)
        {
            if (values.Contains(boxParameter))
                box.Text = (string)values[boxParameter];
            if (values.Contains(userParameter))
                UserName = (string)values[userParameter];
            if (values.Contains("Password"))
                Password = (string)values["Password"];
        }
    }

    public class WMSConnectionControl : LoginConnectionControl
    {
        public WMSConnectionControl() : base(new ComboBox { Name = "comboBoxServerName" }, "FeatureServer", "Username") { }
    }

    public class WFSConnectionControl : LoginConnectionControl
    {
        public WFSConnectionControl() : base(new ComboBox { Name = "comboBoxServerName" }, "FeatureServer", "Username") { }
    }

    public class ODBCConnectionControl : LoginConnectionControl
    {
        public ODBCConnectionControl() : base(new TextBox { Name = "textBoxSourceName" }, "DataSourceName", "UserId") { }
    }

    /// <summary>The plug-in of a provider that has none of its own: the parameter grid, or the
    /// external plug-in named by its assembly and type.</summary>
    public class HostConnectionPlugin : BaseDataConnectPlugin
    {
        private readonly string codeBase, typeName;

        public HostConnectionPlugin(string providerName) { }

        public HostConnectionPlugin(string providerName, string codeBase, string typeName)
        {
            this.codeBase = codeBase;
            this.typeName = typeName;
        }

        protected override IDataConnectConnectionPlugin CreateParameterEditor()
        {
            if (codeBase == null)
                return base.CreateParameterEditor();
            return (IDataConnectConnectionPlugin)Assembly.LoadFrom(new Uri(codeBase).LocalPath).CreateInstance(typeName);
        }
    }

    public class ArcSDEConnectionPlugin : BaseDataConnectPlugin { }
    public class MySqlConnectionPlugin : BaseDataConnectPlugin { }
    public class OracleConnectionPlugin : BaseDataConnectPlugin { }
    public class RFPConnectionPlugin : BaseDataConnectPlugin { }
    public class SDFConnectionPlugin : BaseDataConnectPlugin { }
    public class SHPConnectionPlugin : BaseDataConnectPlugin { }
    public class SqlServerConnectionPlugin : BaseDataConnectPlugin { }
    public class SqlServerSpatialConnectionPlugin : BaseDataConnectPlugin { }
    public class SQLiteConnectionPlugin : BaseDataConnectPlugin { }
    public class PostGISConnectionPlugin : BaseDataConnectPlugin { }

    public class WMSConnectionPlugin : BaseDataConnectPlugin
    {
        protected override ConnectionControl CreateControl() { return new WMSConnectionControl(); }
    }

    public class WFSConnectionPlugin : BaseDataConnectPlugin
    {
        protected override ConnectionControl CreateControl() { return new WFSConnectionControl(); }
    }

    public class ODBCConnectionPlugin : BaseDataConnectPlugin
    {
        protected override ConnectionControl CreateControl() { return new ODBCConnectionControl(); }
    }
}
