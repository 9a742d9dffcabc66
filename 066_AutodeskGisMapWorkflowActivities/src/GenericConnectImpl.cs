using System;

using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Workflow.ComponentModel;

using OSGeo.FDO;
using OSGeo.FDO.ClientServices;
using OSGeo.MapGuide;
using OSGeo.FDO.Connections;
using Autodesk.Gis.Map.Workflow.Resource;
using System.Collections;

namespace Autodesk.Gis.Map.Workflow.Activities
{
    /// <summary>
    /// This class connects and executes against generic FDO provier.
    /// </summary>
    internal class GenericConnectImpl : ConnectImpl
    {
       
        /// <summary>
        /// Constructs the GenericConnectImpl class.
        /// </summary>
        /// <param name="activity">The connect activity object.</param>
        public GenericConnectImpl(ConnectToFdoDataStore activity)
            : base(activity) { }

        protected override string GetResourceId()
        {

            string[] parameters = activity.ProviderName.Split('.');

            string URI = "Library://" + parameters[1] + ".FeatureSource";

            return Util.GenerateUniqueResId(URI);
        }

        /// <summary>
        /// This function runs the activity code.
        /// </summary>
        public override void Execute()
        {
            // After this the base class and the activity share one Hashtable, so values written by
            // the login prompt in base.Execute land in the activity's table.
            this.ConnectionParameters.Clear();
            this.ConnectionParameters = activity.ConnectionParameters;
            base.Execute();
        }


        /// <summary>
        /// Initialize the validation info.
        /// </summary>
        /// <param name="validationInfo">The validation info object.</param>
        public override void InitializeValidation(ActivityValidationInfo validationInfo)
        {
            // Replaces any earlier requirements, leaving ConnectionParameters as the only required
            // property.
            validationInfo.RequiredProperties.Clear();
            ActivityValidationItems items = new ActivityValidationItems();
            items.Items.Add(new ActivityValidationItem("ConnectionParameters", typeof(Hashtable), LocalizedStrings.GetString("ConnectionParametersNotSet")));
            validationInfo.RequiredProperties.Add(items);
        }
    }
}
