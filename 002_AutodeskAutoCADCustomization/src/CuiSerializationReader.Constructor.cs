/*
 * Prepares a CUI XML serialization reader whose constructor gives each instance its own empty
 * tables for renamed panel ids, legacy ribbon metadata items and ribbon control items.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Customization
{
	internal partial class CuiSerializationReader : XmlSerializationReader
	{
		private readonly FileVersion PostRioFileVer = new FileVersion(0, 3, 2, 0);
		private Dictionary<string, string> mRenamedPanelIds;
		private Dictionary<string, RibbonItem> mLegacyRibbonMetaDataItems;
		private Collection<RibbonItem> mRibbonControlItems;

		public CuiSerializationReader()
		{
			this.mRenamedPanelIds = new Dictionary<string, string>();
			this.mLegacyRibbonMetaDataItems = new Dictionary<string, RibbonItem>();
			this.mRibbonControlItems = new Collection<RibbonItem>();
		}
		/// <summary>
		/// Private to this reader; besides two button kinds it offers an Unknown member.
		/// </summary>
		private enum ButtonType
		{
			MouseButton,
			DigitizerButton,
			Unknown
		}
	}
}
