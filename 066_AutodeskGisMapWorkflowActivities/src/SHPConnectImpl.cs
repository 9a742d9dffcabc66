/*
 * Connects a workflow activity to shapefile data through the SHP FDO provider, using the
 * activity's FileName as either a single file or a folder. Execute expands environment variables
 * in the path, rejects an empty result and sets DefaultFileLocation as the only connection
 * parameter, then the base class builds and tests the feature source. GetResourceId and the verb
 * display name both treat an existing directory differently from a file path.
 */
using System;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.ToolUtils;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using Autodesk.Gis.Map.Workflow.Resource;
using System.Text;
using System.IO;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// This class connects and executes against SHP FDO provier.
    /// </summary>
    internal class SHPConnectImpl : ConnectImpl
    {
        /// <summary>
        /// Per-instance count used for fallback resource ids when FileName expands to an empty
        /// path.
        /// </summary>
        private int counter;

        /// <summary>
        /// Constructs the SHPConnectImpl class.
        /// </summary>
        /// <param name="activity">The connect activity object.</param>
        public SHPConnectImpl(ConnectToFdoDataStore activity) : base(activity) { }

        protected override string GetResourceId()
        {
            string filePath = System.Environment.ExpandEnvironmentVariables(activity.FileName);
            if (!string.IsNullOrEmpty(filePath))
            {
                // Only an existing directory gets a directory-based id. Any other path, including
                // one that does not exist, is treated as a file.
                if (Directory.Exists(filePath))
                {
                    return Util.ToUniqueResourceId(new DirectoryInfo(filePath));
                }
                else
                {
                    return Util.ToUniqueResourceId(new FileInfo(filePath));
                }
            }
            else
            {
                return "Library://SHP" + (++counter) + ".FeatureSource";
            }
        }

        /// <summary>
        /// Initialize the validation info.
        /// </summary>
        /// <param name="validationInfo">The validation info object.</param>
        public override void InitializeValidation(ActivityValidationInfo validationInfo)
        {
            validationInfo.RequiredProperties.Clear();
            ActivityValidationItems items = new ActivityValidationItems();
            items.Items.Add(new ActivityValidationItem("FileName", typeof(string), LocalizedStrings.GetString("SHPSourceFileOrFolderNameEmpty")));
            validationInfo.RequiredProperties.Add(items);
        }

        /// <summary>
        /// This function will generate the display to show in the drop down menu while right clicking.
        /// </summary>
        /// <param name="title">Orginial title.</param>
        /// <returns>Target title string.</returns>
        public override string GenerateDisplayNameForVerbs(string title)
        {
            StringBuilder builder = new StringBuilder(title);

            string file = activity.FileName;
            if (!string.IsNullOrEmpty(file))
            {
                // Uses FileName as stored, without expanding environment variables as Execute
                // does.
                if (Directory.Exists(file))
                {
                    DirectoryInfo dir = new DirectoryInfo(file);
                    // A directory shows its full path while a file shows only its name. For
                    // example, title "Connect" with C:\data\roads.shp gives "Connect for
                    // roads.shp" when the localized word is "for".
                    builder.Append(" " + LocalizedStrings.GetString("for") + " " + dir.FullName);
                }
                else
                {
                    FileInfo fileInfo = new FileInfo(file);
                    builder.Append(" " + LocalizedStrings.GetString("for") + " " + fileInfo.Name);
                }
            }

            return builder.ToString();
        }

        /// <summary>
        /// This function runs the activity code.
        /// </summary>
        public override void Execute()
        {
            string filePath = Environment.ExpandEnvironmentVariables(activity.FileName ?? string.Empty);
            if (string.IsNullOrEmpty(filePath))
            {
                throw new ApplicationException(LocalizedStrings.GetString("SourceFileAndFolderNameEmpty"));
            }
            else
            {
                // Clearing first drops any earlier parameters, so DefaultFileLocation is the only
                // key the base Execute sees.
                ConnectionParameters.Clear();
                ConnectionParameters["DefaultFileLocation"] = filePath;
            }

            base.Execute();
        }
    }
}
