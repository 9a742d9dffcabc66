using System;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using System.IO;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// This class connects to and executes against SDF FDO provier.
    /// </summary>
    internal class SDFConnectImpl : ConnectImpl
    {
        private int counter;

        /// <summary>
        /// Constructs the SDFConnectImpl class.
        /// </summary>
        /// <param name="activity">The connect activity object.</param>
        public SDFConnectImpl(ConnectToFdoDataStore activity) : base(activity) { }

        protected override string GetResourceId()
        {
            // The expanded path decides the id, so the same file maps to the same resource id.
            string file = Environment.ExpandEnvironmentVariables(activity.FileName);
            if (!string.IsNullOrEmpty(file))
            {
                return Util.ToUniqueResourceId(new FileInfo(file));
            }
            else
            {
                return "Library://SDF" + (++counter) + ".FeatureSource";
            }
        }

        /// <summary>
        /// Initialize the context.
        /// </summary>
        public override void InitializeContext()
        {
            base.InitializeContext();
        }

        /// <summary>
        /// Initialize the validation info.
        /// </summary>
        /// <param name="validationInfo">The validation info object.</param>
        public override void InitializeValidation(ActivityValidationInfo validationInfo)
        {
            // Replaces any earlier requirements, leaving FileName as the only required property.
            validationInfo.RequiredProperties.Clear();
            ActivityValidationItems items = new ActivityValidationItems();
            items.Items.Add(new ActivityValidationItem("FileName", typeof(string), LocalizedStrings.GetString("SDFSourceNotSet")));
            validationInfo.RequiredProperties.Add(items);
        }

        /// <summary>
        /// This function will generate the display to show in the drop down menu while right clicking.
        /// </summary>
        /// <param name="title">Orginial title.</param>
        /// <returns>Target title string.</returns>
        public override string GenerateDisplayNameForVerbs(string title)
        {
            string ret = title;

            string file = activity.FileName;
            if (!string.IsNullOrEmpty(file))
            {
                FileInfo fileInfo = new FileInfo(file);
                ret = string.Format(LocalizedStrings.GetString("ConnectSDFNewDisplayName"), title, fileInfo.Name);
            }

            return ret;
        }

        /// <summary>
        /// This function runs the activity code.
        /// </summary>
        public override void Execute()
        {
            string fileName = Environment.ExpandEnvironmentVariables(activity.FileName ?? string.Empty);
            if (string.IsNullOrEmpty(fileName))
            {
                throw new ApplicationException(LocalizedStrings.GetString("SDFSourceNotSet"));
            }
            else
            {

                ConnectionParameters.Clear();
                // Parameters are rebuilt on every run from FileName. ReadOnly carries the file's
                // read-only state as "True" or "False".
                bool readOnly = Utility.IsFileReadOnly(fileName);
                ConnectionParameters.Add("File", fileName);
                ConnectionParameters.Add("ReadOnly", readOnly.ToString());
            }

            base.Execute();
        }
    }
}
