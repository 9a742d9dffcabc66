using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A repository for AutoCAD Object Enabler class names.
    /// </summary>
    public class ClassNames
    {
        /// <summary>
        /// The ClassName for the Command Line
        /// </summary>
        public const string kCommandLine = "{D5CF410D-3E11-4D0C-AE69-A75C9B788C47}";

        /// <summary>
        /// The ClassName for the Objects (BYOOP) Palette
        /// </summary>
        public const string kProperties = "{6D32A2D9-832E-11D2-A83C-0060B0872C0B}";

        /// <summary>
        /// The ClassName for the Design Center
        /// </summary>
        public const string kDesignCenter = "{B371F8AA-7FF7-11D2-BA58-0060B0B5E151}";

		/// <summary>
        /// The classname for the Sheetset palette
		/// </summary>
		public const string kSheetSet = "{BEBBB318-2898-4C03-ADA2-360DC6B7AA69}";

        /// <summary>
        /// The ClassName for the Database Connectivity sql software
        /// </summary>
        public const string kDbConnect = "{B6BCB9F4-84B2-11D2-A127-0060B0CE2DA0}";

		/// <summary>
        /// The classname for the tool palettes
		/// </summary>
		public const string kToolPalettes = "{B17B40A6-2761-4BCC-BC48-2B8A465AA5EB}";

		/// <summary>
        /// The classname for the Info palette
		/// </summary>
		public const string kInfoPalette = "{941D0ACA-4F95-45E6-AA36-EEA7773D4924}";

		/// <summary>
        /// The classname for the markup sets palette
		/// </summary>
		public const string kMarkupSet = "{9403002C-2B99-4281-B9DD-F708E0858542}";

		/// <summary>
        /// The classname for the quick calc palette
		/// </summary>
		public const string kQuickCalc = "{ACA19CF8-C061-4301-8E75-49DACFF072AD}";

		/// <summary>
        /// The classname for the external reference palette
		/// </summary>
		public const string kExternalReferences = "{1A11B0B9-1AA0-4E71-95D1-C77737444340}";
		
		/// <summary>
        /// The classname for the render settings palette
		/// </summary>
		public const string kRenderSettings="{888F0E83-D9B4-48A5-AEA9-3867A6121478}";

		/// <summary>
        /// The classname for the dashboard palette
		/// </summary>
		public const string kDashboard="{12F4DCC5-8FDB-4937-8387-E628D5C2ABBF}";
		
		/// <summary>
        /// The classname for the material palette
		/// </summary>
		public const string kMaterials = "{3DE1200A-089D-4CDF-9B39-EC44F585FE73}";

		/// <summary>
        /// The classname for the visual style palette
		/// </summary>
		public const string kVisualStyles="{60284BE8-5CB0-474B-BD85-9D3335F5E471}";

		/// <summary>
        /// The classname for the light list palette
		/// </summary>
		public const string kLightList="{0939E07C-FCEF-4C0D-8349-662031189B8A}";

		/// <summary>
        /// The classname for the sun palette 
		/// </summary>
		public const string kSunProperties="{26C7CFE0-7187-4736-9B70-EF21C803A601}";

		/// <summary>
        /// The classname for the attribute editor 
		/// </summary>
		public const string kAttributeProperty="{0A7F463D-88F1-48EC-A27B-32740FAE3B3D}";

		/// <summary>
        /// The classname for the DpEditor
		/// </summary>
		public const string kDynamicParameterProperty="{98AE4556-95E9-406B-A0A4-0233683F68C3}";

		/// <summary>
		/// The classname for the Ribbon
		/// </summary>
		public const string kRibbon="{B1AC3ED0-9573-4569-A97A-D9CAE382F5D2}";

        /// <summary>
        /// The classname for the Layer Properties Manager
        /// </summary>
        public const string kLayerPropManager="{F1517EC6-62B7-4600-A00C-127FA2170291}";

        /// <summary>
        /// The classname for the Material Browser
        /// </summary>
        public const string kMaterialBrowser="{9278AB26-9620-4FC2-87F1-E4C1187D2EEA}";

        /// <summary>
        /// The classname for the Material Editor
        /// </summary>
        public const string kMaterialEditor="{2E558694-CA42-44DA-8B6B-9D455D210B2E}";
    }
}
