namespace ObreRel.Civil3D.Export.Resources
{
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    internal class Global
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Global()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("ObreRel.Civil3D.Export.Resources.Global", typeof(Global).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string ACMenuItemAdditionFailed { get { return ResourceManager.GetString("ACMenuItemAdditionFailed", resourceCulture); } }
        internal static string ACMenuItemVSP3DDigger { get { return ResourceManager.GetString("ACMenuItemVSP3DDigger", resourceCulture); } }
        internal static string ACMenuItemVSP3DExport { get { return ResourceManager.GetString("ACMenuItemVSP3DExport", resourceCulture); } }
        internal static string ErrCannotFindFileTitle { get { return ResourceManager.GetString("ErrCannotFindFileTitle", resourceCulture); } }
        internal static string ErrExportFailure { get { return ResourceManager.GetString("ErrExportFailure", resourceCulture); } }
        internal static string ErrFailedToInitializeQuadatorApplication { get { return ResourceManager.GetString("ErrFailedToInitializeQuadatorApplication", resourceCulture); } }
        internal static string ErrFailedToInitializeAeccXUiLandAeccApplication { get { return ResourceManager.GetString("ErrFailedToInitializeAeccXUiLandAeccApplication", resourceCulture); } }
        internal static string ErrFailedToInitializeAeccXUiPipeAeccPipeApplication { get { return ResourceManager.GetString("ErrFailedToInitializeAeccXUiPipeAeccPipeApplication", resourceCulture); } }
        internal static string ErrFailedToInitializeAeccXUiRoadwayApplication { get { return ResourceManager.GetString("ErrFailedToInitializeAeccXUiRoadwayApplication", resourceCulture); } }
        internal static string ErrFailedToInitializeAeccXUiSurveyAeccSurveyApplication { get { return ResourceManager.GetString("ErrFailedToInitializeAeccXUiSurveyAeccSurveyApplication", resourceCulture); } }
        internal static string ErrFailedToInitializeGlobals { get { return ResourceManager.GetString("ErrFailedToInitializeGlobals", resourceCulture); } }
        internal static string ErrFileCannotFind { get { return ResourceManager.GetString("ErrFileCannotFind", resourceCulture); } }
        internal static string ErrMissingCorridorCode { get { return ResourceManager.GetString("ErrMissingCorridorCode", resourceCulture); } }
        internal static string ErrMissingCorridorCodeCaption { get { return ResourceManager.GetString("ErrMissingCorridorCodeCaption", resourceCulture); } }
        internal static string ErrorExporting { get { return ResourceManager.GetString("ErrorExporting", resourceCulture); } }
        internal static string ErrSelectionErrorCaption { get { return ResourceManager.GetString("ErrSelectionErrorCaption", resourceCulture); } }
        internal static string ErrSelectionErrorNoneSelected { get { return ResourceManager.GetString("ErrSelectionErrorNoneSelected", resourceCulture); } }
        internal static string ErrUniqueBaselineFailure { get { return ResourceManager.GetString("ErrUniqueBaselineFailure", resourceCulture); } }
        internal static string ExceptionElementDimensionOutOfBounds { get { return ResourceManager.GetString("ExceptionElementDimensionOutOfBounds", resourceCulture); } }
        internal static string ExceptionErrorArgumentInfoNull { get { return ResourceManager.GetString("ExceptionErrorArgumentInfoNull", resourceCulture); } }
        internal static string ExceptionErrorInformationAccess { get { return ResourceManager.GetString("ExceptionErrorInformationAccess", resourceCulture); } }
        internal static string ExceptionErrorPermissionDenied { get { return ResourceManager.GetString("ExceptionErrorPermissionDenied", resourceCulture); } }
        internal static string ExceptionErrorSerializationInfoNull { get { return ResourceManager.GetString("ExceptionErrorSerializationInfoNull", resourceCulture); } }
        internal static string ExceptionGatheringCorridors { get { return ResourceManager.GetString("ExceptionGatheringCorridors", resourceCulture); } }
        internal static string ExceptionGatheringPointGroups { get { return ResourceManager.GetString("ExceptionGatheringPointGroups", resourceCulture); } }
        internal static string ExceptionGatheringSiteFeaturelines { get { return ResourceManager.GetString("ExceptionGatheringSiteFeaturelines", resourceCulture); } }
        internal static string ExceptionGatheringSurfaces { get { return ResourceManager.GetString("ExceptionGatheringSurfaces", resourceCulture); } }
        internal static string ExpFormBtnCancel { get { return ResourceManager.GetString("ExpFormBtnCancel", resourceCulture); } }
        internal static string ExpFormBtnClose { get { return ResourceManager.GetString("ExpFormBtnClose", resourceCulture); } }
        internal static string ExpFormBtnExport { get { return ResourceManager.GetString("ExpFormBtnExport", resourceCulture); } }
        internal static string ExpFormBtnHelp { get { return ResourceManager.GetString("ExpFormBtnHelp", resourceCulture); } }
        internal static string ExpFormBtnSurfMatEdit { get { return ResourceManager.GetString("ExpFormBtnSurfMatEdit", resourceCulture); } }
        internal static string ExpFormBtnSurfMatLoad { get { return ResourceManager.GetString("ExpFormBtnSurfMatLoad", resourceCulture); } }
        internal static string ExpFormCaption2012 { get { return ResourceManager.GetString("ExpFormCaption2012", resourceCulture); } }
        internal static string ExpFormChMatId { get { return ResourceManager.GetString("ExpFormChMatId", resourceCulture); } }
        internal static string ExpFormChMatMask { get { return ResourceManager.GetString("ExpFormChMatMask", resourceCulture); } }
        internal static string ExpFormChMatType { get { return ResourceManager.GetString("ExpFormChMatType", resourceCulture); } }
        internal static string ExpFormChUTile { get { return ResourceManager.GetString("ExpFormChUTile", resourceCulture); } }
        internal static string ExpFormChVTile { get { return ResourceManager.GetString("ExpFormChVTile", resourceCulture); } }
        internal static string ExpFormEventChData { get { return ResourceManager.GetString("ExpFormEventChData", resourceCulture); } }
        internal static string ExpFormEventChInfo { get { return ResourceManager.GetString("ExpFormEventChInfo", resourceCulture); } }
        internal static string ExpFormGrpCorridorCode { get { return ResourceManager.GetString("ExpFormGrpCorridorCode", resourceCulture); } }
        internal static string ExpFormLabelTopCode { get { return ResourceManager.GetString("ExpFormLabelTopCode", resourceCulture); } }
        internal static string MSGCastFailed { get { return ResourceManager.GetString("MSGCastFailed", resourceCulture); } }
        internal static string MSGComputeSceneShift { get { return ResourceManager.GetString("MSGComputeSceneShift", resourceCulture); } }
        internal static string MSGCorridorAnalysis { get { return ResourceManager.GetString("MSGCorridorAnalysis", resourceCulture); } }
        internal static string MSGCorridorHadBrokenLinkSequence { get { return ResourceManager.GetString("MSGCorridorHadBrokenLinkSequence", resourceCulture); } }
        internal static string MSGCorridorHadSiamesePoints { get { return ResourceManager.GetString("MSGCorridorHadSiamesePoints", resourceCulture); } }
        internal static string MSGExportComplete { get { return ResourceManager.GetString("MSGExportComplete", resourceCulture); } }
        internal static string MSGExportFailed { get { return ResourceManager.GetString("MSGExportFailed", resourceCulture); } }
        internal static string MSGExporting { get { return ResourceManager.GetString("MSGExporting", resourceCulture); } }
        internal static string MSGExportingCorridor { get { return ResourceManager.GetString("MSGExportingCorridor", resourceCulture); } }
        internal static string MSGExportingPointGroup { get { return ResourceManager.GetString("MSGExportingPointGroup", resourceCulture); } }
        internal static string MSGExportingSite { get { return ResourceManager.GetString("MSGExportingSite", resourceCulture); } }
        internal static string MSGExportingSurface { get { return ResourceManager.GetString("MSGExportingSurface", resourceCulture); } }
        internal static string MSGExtractAppliedAssembly { get { return ResourceManager.GetString("MSGExtractAppliedAssembly", resourceCulture); } }
        internal static string MSGExtractAppliedSubAssembly { get { return ResourceManager.GetString("MSGExtractAppliedSubAssembly", resourceCulture); } }
        internal static string MSGExtractBaseline { get { return ResourceManager.GetString("MSGExtractBaseline", resourceCulture); } }
        internal static string MSGExtractCalculatedLink { get { return ResourceManager.GetString("MSGExtractCalculatedLink", resourceCulture); } }
        internal static string MSGExtractCalculatedPoint { get { return ResourceManager.GetString("MSGExtractCalculatedPoint", resourceCulture); } }
        internal static string MSGExtractionTime { get { return ResourceManager.GetString("MSGExtractionTime", resourceCulture); } }
        internal static string MSGExtractOffsetBaseline { get { return ResourceManager.GetString("MSGExtractOffsetBaseline", resourceCulture); } }
        internal static string MSGExtractRegion { get { return ResourceManager.GetString("MSGExtractRegion", resourceCulture); } }
        internal static string MSGFailedToCreateData { get { return ResourceManager.GetString("MSGFailedToCreateData", resourceCulture); } }
        internal static string MSGObtainingData { get { return ResourceManager.GetString("MSGObtainingData", resourceCulture); } }
        internal static string MSGUnableToFind { get { return ResourceManager.GetString("MSGUnableToFind", resourceCulture); } }
        internal static string MSGUnsupported { get { return ResourceManager.GetString("MSGUnsupported", resourceCulture); } }
        internal static string OFDDefaultExtension { get { return ResourceManager.GetString("OFDDefaultExtension", resourceCulture); } }
        internal static string OFDDefaultSurfaceMaterialMaskExtension { get { return ResourceManager.GetString("OFDDefaultSurfaceMaterialMaskExtension", resourceCulture); } }
        internal static string OFDExportFile { get { return ResourceManager.GetString("OFDExportFile", resourceCulture); } }
        internal static string OFDFilter { get { return ResourceManager.GetString("OFDFilter", resourceCulture); } }
        internal static string OFDLoadSurfaceMaterialMask { get { return ResourceManager.GetString("OFDLoadSurfaceMaterialMask", resourceCulture); } }
        internal static string OFDSurfaceMaterialMaskFilter { get { return ResourceManager.GetString("OFDSurfaceMaterialMaskFilter", resourceCulture); } }
        internal static string TreeNodeCorridorsName { get { return ResourceManager.GetString("TreeNodeCorridorsName", resourceCulture); } }
        internal static string TreeNodePointGroupsName { get { return ResourceManager.GetString("TreeNodePointGroupsName", resourceCulture); } }
        internal static string TreeNodeSitesName { get { return ResourceManager.GetString("TreeNodeSitesName", resourceCulture); } }
        internal static string TreeNodeSurfacesName { get { return ResourceManager.GetString("TreeNodeSurfacesName", resourceCulture); } }
        internal static string WarnStringOutOfDate { get { return ResourceManager.GetString("WarnStringOutOfDate", resourceCulture); } }
    }
}
