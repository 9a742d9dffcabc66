/*
 * Holds RDF-related string constants and builds metadata predicate URIs. It does this by appending
 * a per-type suffix from InternalMetaDataValue to the resource-definitions base URI.
 */
using System.Text;
using Autodesk.Gis.Map.ObjectData;

internal sealed class RdfUris
{
    public const string pmstrRdfType     = "http://www.w3.org/1999/02/22-rdf-syntax-ns#type";
    public const string pmstrLayerBaseType	= "http://www.autodesk.com/gis/resource/definitions/";
    public const string pmstrRdfMimeType = "application/rdf+xml";
    public const string pmstrRdfXmlType  = "rdfxml";

    public const string s_pmstrBaseUriMarker = "*";

    /// <summary>
    /// For example, titleMetaData gives pmstrLayerBaseType followed by pmstrMetaData_Title. A value
    /// that matches no case falls through the switch, and the method returns the base URI alone.
    /// </summary>
    public static string GetMetaDataString(InternalMetaDataType metaDataType)
    {
        StringBuilder retVal = new StringBuilder();
        retVal.Append(pmstrLayerBaseType);
        switch (metaDataType)
        {
            case InternalMetaDataType.titleMetaData:
                retVal.Append(InternalMetaDataValue.pmstrMetaData_Title);
            break;
            case InternalMetaDataType.descriptionMetaData:
                retVal.Append(InternalMetaDataValue.pmstrMetaData_Description);
            break;
            case InternalMetaDataType.urlMetaData:
                retVal.Append(InternalMetaDataValue.pmstrMetaData_URL);
            break;
            case InternalMetaDataType.streamMetaData:
                retVal.Append(InternalMetaDataValue.pmstrMetaDataStream_Object);
                break;
        }
        return retVal.ToString();
    }
}
