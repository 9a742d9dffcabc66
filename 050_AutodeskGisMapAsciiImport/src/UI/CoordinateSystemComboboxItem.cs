using System.Data;
using System.Windows.Forms;
using System.Text;
using System.Security.Permissions;

using OSGeo.MapGuide;

using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.DataConnect.UI;

using Autodesk.Gis.Map.AsciiImport.Controls;
using Autodesk.Gis.Map.AsciiImport.Utils;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
#if COORDINATESYSTEMTYPE_SECOND_COPY // built from ICoordinateSystemManager.cs (README)
	/// <summary>
	/// To hold the coordinate system  types
	/// </summary>
	enum CoordinateSystemType
	{
		/// <summary>
		/// For the coordinate from DWG file
		/// </summary>
		DWG=0,

		/// <summary>
		/// For the coordinate from Last used in Map 3D
		/// </summary>
		LastUsed,

		/// <summary>
		/// For the coordinate from data store such as SDF/ARCSDE ...
		/// </summary>
		DataStore // such as SDF
	};

#endif

	/// <summary>
	/// Combo box entry. ToString gives the display text through a localized format chosen by type.
	/// </summary>
	class CoordinateSystemComboboxItem
	{
		string name;
		CoordinateSystemType type;

		/// <summary>
		/// for add the coordinate ystem to the combobox display string
		/// </summary>
		/// <param name="name">coordinate system name</param>
		/// <param name="type">coordinate system type</param>
		public CoordinateSystemComboboxItem(string name, CoordinateSystemType type)
		{
			this.name = name;
			this.type = type;
		}
		/// <summary>
		/// Get or Set the coordinate name
		/// </summary>
		public string Name
		{
			get
			{
				return this.name;
			}
			set
			{
				this.name = value;
			}
		}
		
		/// <summary>
		/// for display the coordinate system name with type in the combobox
		/// </summary>
		/// <returns>Returned the combobox display string</returns>
		public override string ToString()
		{
			// An unknown type produces an empty display string.
			string result="";
			switch (this.type)
			{
				case CoordinateSystemType.DWG:
					result = string.Format(LocalizedStrings.GetString("txtCSDwg"), this.name);
					break;
				case CoordinateSystemType.LastUsed:
					result = string.Format(LocalizedStrings.GetString("txtCSLastUsed"), this.name);
					break;
				case CoordinateSystemType.DataStore:
					result = string.Format(LocalizedStrings.GetString("txtCSDataStore"), this.name);
					break;			
			}
			return result;
		}
	}
}
