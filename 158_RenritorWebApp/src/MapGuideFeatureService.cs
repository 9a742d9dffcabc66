/*
 * Supplies MapGuide feature and resource services to the shared feature-service wrapper base,
 * taking them from MapGuideUtil's process-wide admin site connection. It also fixes the wrapper's
 * options: no nested transactions, resource ids used as given, the AdoNet_ temporary prefix, new
 * XML and no FDO connection.
 */
using OSGeo.MapGuide;
using Renritor.Data.Provider.FDO.FeatureServiceWrapper;

namespace Renritor.Web.App
{
    public class MapGuideFeatureService : AbstractFeatureService
    {
        private const string MapGuideFeatureResourceIdPrefix = "Library://AppExtPreserved/Temp/AdoNet_";


        private MgFeatureService mFeatureService;
        private MgResourceService mResourceService;

        #region Implement Abstract Methods

        public override bool IsNestedTransaction(MgTransaction transaction)
        {
            return false;
        }

        public override MgResourceIdentifier GetTranslatedFeatureSourceIdentifer(string featureSourceResourceIdentifier)
        {
            return new MgResourceIdentifier(featureSourceResourceIdentifier);
        }


        protected override FeatureServiceType FeatureServiceType
        {
            get { return FeatureServiceType.Mg; }
        }

        /// <summary>
        /// Each service is created on first access from the shared default site connection and kept
        /// in its field; if the cast yields null, the next access tries again.
        /// </summary>
        public override MgFeatureService FeatureService
        {
            get { return mFeatureService ?? (mFeatureService = MapGuideUtil.DefaultSiteConnection.CreateService((int)MgServiceType.FeatureService) 
                as MgFeatureService); }
        }

        public override MgResourceService ResourceService
        {
            get { return mResourceService ?? (mResourceService = MapGuideUtil.DefaultSiteConnection.CreateService((int)MgServiceType.ResourceService) 
                as MgResourceService); }
        }


        #endregion

        public override string FeatureResourceIdPrefix
        {
            get { return MapGuideFeatureResourceIdPrefix; }
        }

        public override bool NeedsNewXml
        {
            get { return true; }
        }

        public override bool UseFdoConnection
        {
            get
            {
                return false;
            }
        }
    }
}
