using System;
using System.ComponentModel;
using System.Drawing;

namespace Autodesk.Gis.Map.UI.DataExtension
{
/// <summary>
/// Class stores our resource strings
/// </summary>
public class Resource
{
    /// <summary>
    /// One manager per process, keyed on this type, so every lookup reads the resources embedded
    /// next to Resource.
    /// </summary>
    private static ComponentResourceManager Manager = 
        new ComponentResourceManager(typeof(Resource));
	
	// The following function provide a typesafe way to get hold 
	// of embedded resources.
	protected Resource() {}
	/// <summary>The add-on's native module behind these commands.</summary>
	public const string AcMapDataExtensionUI = "AcMapDataExtensionUI.arx";
	/// <summary>
	/// Returns null when the id is not found; callers pass the result straight into String.Format
	/// or a caption.
	/// </summary>
	public static string String( string sId ) { return Manager.GetString(sId); }
	public static Bitmap Bitmap( string sId ) { return (Bitmap)Manager.GetObject(sId); }
	public static Icon Icon( string sId ) {	return (Icon)Manager.GetObject(sId); }
}

/// <summary>
/// Temporary reference to the legacy resourceStrings class
/// Consider using inherited Resource class instead
/// </summary>
public class resourceStrings : Resource
{
	/// <summary>
	/// Kept only as a forwarder so older callers still compile; new code should call
	/// Resource.String.
	/// </summary>
	[Obsolete("Use Resource::String() instead")]
	public static string GetString(string id) {return Resource.String(id);}
}
}
