using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Map.Gws
{
    public partial class GwsRenritorFeatureInfo
    {
        /// <summary>The feature class type the layer format named.</summary>
        public Renritor.Data.FeatureClassType FeatureClassType
        {
            get { return m_featureClassType; }
        }
    }

    public partial class GwsXDataHandler
    {
        /// <summary>
        /// The head of a feature entity's extended data, in the order InitFromEntity reads it:
        /// application, id, feature class, its type, elevation flag, database type, connection, map layer.
        /// </summary>
        internal static ResultBuffer BuildXDataHead(GwsFeatureInfo fromNode)
        {
            return BuildXDataHead(fromNode.RenritorInfo, null != fromNode.AutoCadInfo && fromNode.AutoCadInfo.HasElevation);
        }

        internal static ResultBuffer BuildXDataHead(GwsRenritorFeatureInfo info)
        {
            return BuildXDataHead(info, false);
        }

        private static ResultBuffer BuildXDataHead(GwsRenritorFeatureInfo info, bool hasElevation)
        {
            return new ResultBuffer(
                new TypedValue((int)DxfCode.ExtendedDataRegAppName, "TB2008"),
                new TypedValue((int)DxfCode.ExtendedDataAsciiString, info.Fid.ToString()),
                new TypedValue((int)DxfCode.ExtendedDataAsciiString, info.FeatureClassName),
                new TypedValue((int)DxfCode.ExtendedDataAsciiString, info.FeatureClassType.ToString()),
                new TypedValue((int)DxfCode.ExtendedDataInteger16, (short)(hasElevation ? 1 : 0)),
                new TypedValue((int)DxfCode.ExtendedDataAsciiString, info.DataStoreConnection.Identifier.DatabaseType),
                new TypedValue((int)DxfCode.ExtendedDataAsciiString, info.DataStoreConnection.Identifier.SafeConnectionString),
                new TypedValue((int)DxfCode.ExtendedDataAsciiString, info.Map3DLayerName));
        }
    }
}
