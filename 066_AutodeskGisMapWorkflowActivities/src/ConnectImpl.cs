using System;
using System.Diagnostics;
using System.IO;
using System.Collections;
using System.Drawing;
using System.Text;

using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Workflow.ComponentModel;

using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// Base for a connect step. It builds a feature source definition from ConnectionParameters,
    /// stores it in the resource service, tests the connection and keeps the resource id in Id.
    /// Subclasses fill the parameters and choose the id.
    /// </summary>
    internal abstract class ConnectImpl
    {

        /// <summary>
        /// The feature service.
        /// </summary>
        protected AcMapFeatureService featureService;
        /// <summary>
        /// The connect activity object.
        /// </summary>
        protected ConnectToFdoDataStore activity;

        private Hashtable connectionParameters = new Hashtable();

        private string id;
        /// <summary>
        /// Supports the connection parameters that are required or optional.
        /// Contains all of the connection parameters like "UserName", "Password".
        /// </summary>
        public Hashtable ConnectionParameters
        {
            get { return connectionParameters; }
            set { connectionParameters = value; }
        }

        /// <summary>
        /// Keep the string of the connection resource if successfully connect.
        /// </summary>
        public string Id
        {
            get { return id; }
            set { id = value; }
        }

        /// <summary>
        /// Constructs the ConnectImpl class.
        /// </summary>
        /// <param name="activity">The connect activity object.</param>
        public ConnectImpl(ConnectToFdoDataStore activity)
        {
            this.activity = activity;
        }

        /// <summary>
        /// Gets the identifier of the feature source resource to create.
        /// </summary>
        /// <returns>The resource identifier string.</returns>
        protected abstract string GetResourceId();

        /// <summary>
        /// Initialize the context.
        /// </summary>
        public virtual void InitializeContext()
        {
            featureService = AcMapServiceFactory.GetService(MgServiceType.FeatureService) as AcMapFeatureService;
        }

        /// <summary>
        /// Initialize the validation info.
        /// </summary>
        /// <param name="validationInfo">The validation info object.</param>
        public virtual void InitializeValidation(ActivityValidationInfo validationInfo)
        {
            // child classes implement
        }

        /// <summary>
        /// This function will generate the display to show in the drop down menu while right clicking.
        /// </summary>
        /// <param name="title">Orginial title.</param>
        /// <returns>Target title string.</returns>
        public virtual string GenerateDisplayNameForVerbs(string title)
        {
            return title;
        }

        /// <summary>
        /// This function writes the message in the trace window.
        /// </summary>
        /// <param name="message">The tracing message.</param>
        protected virtual void WriteTrace(string message)
        {
            // The double indent nests these lines under the workflow's own trace output and is
            // undone right after.
            Trace.Indent();
            Trace.Indent();
            Trace.WriteLine(activity.Name + ": " + message);
            Trace.Unindent();
            Trace.Unindent();
        }

        /// <summary>
        /// This function runs the activity code.
        /// </summary>
        public virtual void Execute()
        {
            MgResourceIdentifier connection = null;

            //Show the UIEditor callback. Note this callback is special for various FDO providers
            if (!activity.PromptAtRuntime && connectionParameters.Count > 0 && activity.NeedLoginInfo && !connectionParameters.Contains("Password"))
            {
                // The editor opens at the designer location of this activity, or at Point.Empty
                // when none is known. It writes into activity.ConnectionParameters, which is read
                // back afterwards.
                Point origin = Point.Empty;
                if (MapSequence.ActivityDesignerLocations.ContainsKey(activity.Name))
                {
                    origin = MapSequence.ActivityDesignerLocations[activity.Name];
                }
                activity.DisplayInputEditor(origin);
                connectionParameters = activity.ConnectionParameters;
            }

            if (connectionParameters.Count > 0)
            {
                // Keys and values alternate in one flat array, e.g. {"File", "C:\a.sdf",
                // "ReadOnly", "False"}. Only File values have environment variables expanded.
                string[] parameters = new string[connectionParameters.Count * 2];
                int i = 0;
                foreach (string key in connectionParameters.Keys)
                {
                    parameters[i] = key;
                    string value = connectionParameters[key] as string;
                    if (key == "File")
                    {
                        value = Environment.ExpandEnvironmentVariables(value);
                    }
                    // For "@RememberPassword" i does not advance, so the next key overwrites its
                    // slot.
                    if (key != "@RememberPassword")
                    {
                        parameters[i + 1] = value;
                        i += 2;
                    }
                }

                WriteTrace("Creating feature source definition");
                string fsDef = Util.CreateFeatureSourceDefinition(activity.ProviderName, parameters);

                if (!string.IsNullOrEmpty(fsDef))
                {
                    // GetResourceId is called only when a definition was produced, so the counters
                    // in subclasses advance only then.
                    connection = new MgResourceIdentifier(GetResourceId());
                    byte[] bytes = Util.StringToBytes(fsDef);
                    MgByteSource source = new MgByteSource(bytes, bytes.Length);
                    Util.ResourceService.SetResource(connection, source.GetReader(), null);
                    WriteTrace("Created feature source definition");
                }
            }

            // No definition means no resource, and that counts as a failed connection.
            bool result = (null != connection && featureService.TestConnection(connection));
            if (result)
            {
                WriteTrace("Connected to " + connection.Name);
                this.Id = connection.ToString();
            }
            else
            {
                // On failure the stored feature source is removed from the repository before the
                // exception is thrown.
                if (connection != null && Util.ResourceService.ResourceExists(connection))
                    Util.ResourceService.DeleteResource(connection);
                throw new ApplicationException(LocalizedStrings.GetString("FailedToConnectToFDODataStore"));
            }
        }
    }
}
