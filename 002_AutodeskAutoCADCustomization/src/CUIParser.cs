/*
 * Adapts XmlSerializer to read and write a CustomizationSection through custom reader and writer
 * types. The base class creates them through CreateReader and CreateWriter, then Deserialize and
 * Serialize hand the work to them. Reading fills the section passed to the constructor rather than
 * building a new object. Root element names are kept in static fields shared by every instance,
 * and each construction sets them again.
 */
using System.Xml.Serialization;
using Autodesk.AutoCAD.DatabaseServices;
using System.Windows;
using System.Resources;
using Autodesk.AutoCAD.Customization;

namespace Autodesk.AutoCAD.Customization
{
	#region CUIParser
	internal class CUIParser : XmlSerializer
	{
		#region fields and properties

		public static FileVersion currentFileVersion = null;
		public static string id_CustSection;
		public static string id_WorkspaceRoot;
		public static string id_MenuGroup;
		public static string id_AcceleratorRoot;
		public static string id_OverrideRoot;
		public static string id_MouseButtonRoot;
		public static string id_PopMenuRoot;
		public static string id_ContextPopMenuRoot;
		public static string id_ToolbarRoot;
		public static string id_DoubleClickRoot;
		public static string id_QuickPropertiesRoot;
		public static string id_RolloverTooltipRoot;
		public static string id_RibbonRoot;
		public static string id_QuickAccessToolbarRoot;
		public static string id_ToolPanelRoot;
		public static string id_PanelSetRoot;
		public static string id_ScreenMenuRoot;
		public static string id_ImageMenuRoot;
		public static string id_TabletMenuRoot;
		public static string id_DigitizerButtonRoot;
		public static string id_LSPFiles;
		
		/// <summary>
		/// When true, the writer is created in package mode and Serialize passes RootElementName as
		/// the root to write; otherwise null is passed.
		/// </summary>
		public bool MenuPackageSerialization { get; set; } 
		
		// The name of the root element of a serialized document 
		// It can be either CustSection, or any of the other roots in the CUI file
		// This is used by the file system only
		public string RootElementName { get; set; }
		
		/// <summary>
		/// The section that Deserialize fills and returns; it is set only by the constructor.
		/// </summary>
		private CustomizationSection _cs;
		#endregion
		
#region constructor
		public CUIParser(CustomizationSection cs)
		{
			this._cs = cs;
			MenuPackageSerialization = false;			
			InitIDs();
		}
#endregion
		
#region other methods

		private void InitIDs()
		{
			id_CustSection = "CustSection";
			id_WorkspaceRoot = "WorkspaceRoot";
			id_MenuGroup = "MenuGroup";
			id_AcceleratorRoot = "AcceleratorRoot";
			id_OverrideRoot = "OverrideRoot";
			id_MouseButtonRoot = "MouseButtonRoot";
			id_PopMenuRoot = "PopMenuRoot";
			id_ContextPopMenuRoot = "ContextPopMenuRoot";
			id_ToolbarRoot = "ToolbarRoot";
			id_DoubleClickRoot = "DoubleClickRoot";
			id_QuickPropertiesRoot = "QuickPropertiesRoot";
			id_RolloverTooltipRoot = "RolloverTooltipRoot";
			id_RibbonRoot = "RibbonRoot";
			id_QuickAccessToolbarRoot = "QuickAccessToolbarRoot";
			id_ToolPanelRoot = "ToolPanelRoot";
			id_PanelSetRoot = "PanelSetRoot";
			id_ScreenMenuRoot = "ScreenMenuRoot";
			id_ImageMenuRoot = "ImageMenuRoot";
			id_TabletMenuRoot = "TabletMenuRoot";
			id_DigitizerButtonRoot = "DigitizerButtonRoot";
			id_LSPFiles = "LSPFiles";
		}
		
		protected override object Deserialize(XmlSerializationReader reader)
		{
			try
			{
				// IsParsing is a static flag that, for example, lets ObjectTypeCollection.Add
				// accept duplicate items during a read; the finally block clears it even if the
				// reader throws.
				CustomizationSection.IsParsing = true;
				((CuiSerializationReader)reader).Read_GenericRootElementHandler(_cs);
			}
			finally
			{
				CustomizationSection.IsParsing = false;
			}
			// Returns the constructor's section, so the caller's own instance is the result.
			return _cs;
		}
		protected override XmlSerializationReader CreateReader()
		{
			return new CuiSerializationReader();
		}
		protected override void Serialize(object value, XmlSerializationWriter writer)
		{
			// MenuPackageSerialization decides whether all elements are serialized, or just the MenuGroup element
			((CuiSerializationWriter)writer).Write_GenericRootElement(value, MenuPackageSerialization == true ? RootElementName : null);
		}
		protected override XmlSerializationWriter CreateWriter()
		{
			// The flag is read when the writer is created, so it must be set before serializing.
			return new CuiSerializationWriter(MenuPackageSerialization);
		}
#endregion
	}
#endregion
}
