#pragma warning disable 1591

namespace Renritor.Web.App.Properties {
    [System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    internal class Resources {
        
        private static System.Resources.ResourceManager resourceMan;
        
        private static System.Globalization.CultureInfo resourceCulture;
        
        [System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Resources.ResourceManager ResourceManager {
            get {
                if ((resourceMan == null)) {
                    System.Resources.ResourceManager temp = new System.Resources.ResourceManager("Renritor.Web.App.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string AdminUsernameNotFound {
            get {
                return ResourceManager.GetString("AdminUsernameNotFound", resourceCulture);
            }
        }
        
        internal static string ClientAssembly {
            get {
                return ResourceManager.GetString("ClientAssembly", resourceCulture);
            }
        }
        
        internal static string ClientCreateANewObject {
            get {
                return ResourceManager.GetString("ClientCreateANewObject", resourceCulture);
            }
        }
        
        internal static string ClientErrorInWebApp {
            get {
                return ResourceManager.GetString("ClientErrorInWebApp", resourceCulture);
            }
        }
        
        internal static string ClientSource {
            get {
                return ResourceManager.GetString("ClientSource", resourceCulture);
            }
        }
        
        internal static string ClientStack {
            get {
                return ResourceManager.GetString("ClientStack", resourceCulture);
            }
        }
        
        internal static string ClientRenritorWebClientErrorExecute {
            get {
                return ResourceManager.GetString("ClientRenritorWebClientErrorExecute", resourceCulture);
            }
        }
        
        internal static string ClientRenritorWebClientErrorFileUpload {
            get {
                return ResourceManager.GetString("ClientRenritorWebClientErrorFileUpload", resourceCulture);
            }
        }
        
        internal static string ClientRenritorWebClientErrorLogin {
            get {
                return ResourceManager.GetString("ClientRenritorWebClientErrorLogin", resourceCulture);
            }
        }
        
        internal static string ClientRenritorWebClientErrorMap {
            get {
                return ResourceManager.GetString("ClientRenritorWebClientErrorMap", resourceCulture);
            }
        }
        
        internal static string ClientRenritorWebServerErrorClienttoPage {
            get {
                return ResourceManager.GetString("ClientRenritorWebServerErrorClienttoPage", resourceCulture);
            }
        }
        
        internal static string ClientRenritorWebServerErrorPageToClient {
            get {
                return ResourceManager.GetString("ClientRenritorWebServerErrorPageToClient", resourceCulture);
            }
        }
        
        internal static string ClientYouAreAlreadyLog {
            get {
                return ResourceManager.GetString("ClientYouAreAlreadyLog", resourceCulture);
            }
        }
        
        internal static string ClientYouAreNotLogged {
            get {
                return ResourceManager.GetString("ClientYouAreNotLogged", resourceCulture);
            }
        }
        
        internal static string ErrorDecryptDefaultAdminPassword {
            get {
                return ResourceManager.GetString("ErrorDecryptDefaultAdminPassword", resourceCulture);
            }
        }
        
        internal static string Exception_CanNotFindMapName {
            get {
                return ResourceManager.GetString("Exception_CanNotFindMapName", resourceCulture);
            }
        }
        
        internal static string Exception_CanNotGetDefaultMapDefinition {
            get {
                return ResourceManager.GetString("Exception_CanNotGetDefaultMapDefinition", resourceCulture);
            }
        }
        
        internal static string Exception_FileNotFound {
            get {
                return ResourceManager.GetString("Exception_FileNotFound", resourceCulture);
            }
        }
        
        internal static string Exception_IntegrateWindowsAuthentication {
            get {
                return ResourceManager.GetString("Exception_IntegrateWindowsAuthentication", resourceCulture);
            }
        }
        
        internal static string Exception_InvalidTaskParameter {
            get {
                return ResourceManager.GetString("Exception_InvalidTaskParameter", resourceCulture);
            }
        }
        
        internal static string Exception_InvalidUsernameOrPassword {
            get {
                return ResourceManager.GetString("Exception_InvalidUsernameOrPassword", resourceCulture);
            }
        }
        
        internal static string Exception_NeedAdminPrivilege {
            get {
                return ResourceManager.GetString("Exception_NeedAdminPrivilege", resourceCulture);
            }
        }
        
        internal static string Exception_NoAvailableFeature {
            get {
                return ResourceManager.GetString("Exception_NoAvailableFeature", resourceCulture);
            }
        }
        
        internal static string Exception_NoCoordinateSystem {
            get {
                return ResourceManager.GetString("Exception_NoCoordinateSystem", resourceCulture);
            }
        }
        
        internal static string Exception_NoCorresondingTask {
            get {
                return ResourceManager.GetString("Exception_NoCorresondingTask", resourceCulture);
            }
        }
        
        internal static string Exception_NoInvokingServiceInitiated {
            get {
                return ResourceManager.GetString("Exception_NoInvokingServiceInitiated", resourceCulture);
            }
        }

        internal static string Exception_NoMgSession {
            get {
                return ResourceManager.GetString("Exception_NoMgSession", resourceCulture);
            }
        }
        
        internal static string Exception_NoParameter {
            get {
                return ResourceManager.GetString("Exception_NoParameter", resourceCulture);
            }
        }
        
        internal static string Exception_NoProperDocument {
            get {
                return ResourceManager.GetString("Exception_NoProperDocument", resourceCulture);
            }
        }
        
        internal static string Exception_NoSessionSetter {
            get {
                return ResourceManager.GetString("Exception_NoSessionSetter", resourceCulture);
            }
        }
        
        internal static string Exception_NoWorkspace {
            get {
                return ResourceManager.GetString("Exception_NoWorkspace", resourceCulture);
            }
        }
        
        internal static string Exception_ShouldHaveOneOfParameters {
            get {
                return ResourceManager.GetString("Exception_ShouldHaveOneOfParameters", resourceCulture);
            }
        }
        
        internal static string Exception_ShouldHaveParameters {
            get {
                return ResourceManager.GetString("Exception_ShouldHaveParameters", resourceCulture);
            }
        }
        
        internal static string Exception_ShouldHavePartParameters {
            get {
                return ResourceManager.GetString("Exception_ShouldHavePartParameters", resourceCulture);
            }
        }
        
        internal static string Exception_WorkspaceOpenTimeOut {
            get {
                return ResourceManager.GetString("Exception_WorkspaceOpenTimeOut", resourceCulture);
            }
        }
        
        internal static string Exception_WrongDocName {
            get {
                return ResourceManager.GetString("Exception_WrongDocName", resourceCulture);
            }
        }
        
        internal static string Exception_WrongParameterValue {
            get {
                return ResourceManager.GetString("Exception_WrongParameterValue", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_CanNotFindFeature {
            get {
                return ResourceManager.GetString("FeatureEditingError_CanNotFindFeature", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_CanNotFindFeatureClass {
            get {
                return ResourceManager.GetString("FeatureEditingError_CanNotFindFeatureClass", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_CanNotFindLayer {
            get {
                return ResourceManager.GetString("FeatureEditingError_CanNotFindLayer", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_CanNotParseGeometry {
            get {
                return ResourceManager.GetString("FeatureEditingError_CanNotParseGeometry", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_CanNotTransformGeometry {
            get {
                return ResourceManager.GetString("FeatureEditingError_CanNotTransformGeometry", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_ErrorFeatureClassName {
            get {
                return ResourceManager.GetString("FeatureEditingError_ErrorFeatureClassName", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_NoFID {
            get {
                return ResourceManager.GetString("FeatureEditingError_NoFID", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_NoGeometry {
            get {
                return ResourceManager.GetString("FeatureEditingError_NoGeometry", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_NoLayerName {
            get {
                return ResourceManager.GetString("FeatureEditingError_NoLayerName", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_NoMapName {
            get {
                return ResourceManager.GetString("FeatureEditingError_NoMapName", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_NoSessionId {
            get {
                return ResourceManager.GetString("FeatureEditingError_NoSessionId", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_NotFeatureInCurrrentWorkspace {
            get {
                return ResourceManager.GetString("FeatureEditingError_NotFeatureInCurrrentWorkspace", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_NoWorkspaceOpened {
            get {
                return ResourceManager.GetString("FeatureEditingError_NoWorkspaceOpened", resourceCulture);
            }
        }
        
        internal static string FeatureEditingError_UnknownReason {
            get {
                return ResourceManager.GetString("FeatureEditingError_UnknownReason", resourceCulture);
            }
        }
        
        internal static string InfoID {
            get {
                return ResourceManager.GetString("InfoID", resourceCulture);
            }
        }
        
        internal static string InfoIP {
            get {
                return ResourceManager.GetString("InfoIP", resourceCulture);
            }
        }
        
        internal static string Logout {
            get {
                return ResourceManager.GetString("Logout", resourceCulture);
            }
        }

        internal static string MainMapDisplayModelMapName {
            get {
                return ResourceManager.GetString("MainMapDisplayModelMapName", resourceCulture);
            }
        }

        internal static string MainMapDisplayModelName {
            get {
                return ResourceManager.GetString("MainMapDisplayModelName", resourceCulture);
            }
        }

        internal static string MemoryInformation {
            get {
                return ResourceManager.GetString("MemoryInformation", resourceCulture);
            }
        }
        
        internal static string Message_WorkspaceOpening {
            get {
                return ResourceManager.GetString("Message_WorkspaceOpening", resourceCulture);
            }
        }
        
        internal static string NameOfNullCoordinateSystem {
            get {
                return ResourceManager.GetString("NameOfNullCoordinateSystem", resourceCulture);
            }
        }
        
        internal static string OpenWorkspace {
            get {
                return ResourceManager.GetString("OpenWorkspace", resourceCulture);
            }
        }
        
        internal static string PositionFinderUtilsTryToConvert {
            get {
                return ResourceManager.GetString("PositionFinderUtilsTryToConvert", resourceCulture);
            }
        }
        
        internal static string SiteCannotFindFile {
            get {
                return ResourceManager.GetString("SiteCannotFindFile", resourceCulture);
            }
        }
        
        internal static string SiteErrorMessage {
            get {
                return ResourceManager.GetString("SiteErrorMessage", resourceCulture);
            }
        }
        
        internal static string String1 {
            get {
                return ResourceManager.GetString("String1", resourceCulture);
            }
        }
        
        internal static string SwitchMapCsValidationError {
            get {
                return ResourceManager.GetString("SwitchMapCsValidationError", resourceCulture);
            }
        }
        
        internal static string SwitchMapMgAppError {
            get {
                return ResourceManager.GetString("SwitchMapMgAppError", resourceCulture);
            }
        }
        
        internal static string SwitchMapNewMapCSIncompatible {
            get {
                return ResourceManager.GetString("SwitchMapNewMapCSIncompatible", resourceCulture);
            }
        }
        
        internal static string SwitchMapTransformCreateError {
            get {
                return ResourceManager.GetString("SwitchMapTransformCreateError", resourceCulture);
            }
        }
        
        internal static string SwitchMapViewBoundaryFetchError {
            get {
                return ResourceManager.GetString("SwitchMapViewBoundaryFetchError", resourceCulture);
            }
        }
        
        internal static string WebConfigFileNotFound {
            get {
                return ResourceManager.GetString("WebConfigFileNotFound", resourceCulture);
            }
        }
        
        internal static string WebPaegSearchLogicWhileGetSequential {
            get {
                return ResourceManager.GetString("WebPaegSearchLogicWhileGetSequential", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetIdUser {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetIdUser", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetIdUserGroup {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetIdUserGroup", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetMapApplicationPlugin {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetMapApplicationPlugin", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetName {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetName", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetPlugin {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetPlugin", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetSnapEnableInfo {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetSnapEnableInfo", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetSnapRadius {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetSnapRadius", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetWkspcGroupUser {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetWkspcGroupUser", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetWorksapce {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetWorksapce", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetWorkspcGroup {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetWorkspcGroup", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetWorkspcPlugin {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetWorkspcPlugin", resourceCulture);
            }
        }
        
        internal static string WebPageLogicCantGetWorkspcUser {
            get {
                return ResourceManager.GetString("WebPageLogicCantGetWorkspcUser", resourceCulture);
            }
        }
        
        internal static string WebPageLogicFromApplication {
            get {
                return ResourceManager.GetString("WebPageLogicFromApplication", resourceCulture);
            }
        }
        
        internal static string WebPageLogicFromApplicationOpen {
            get {
                return ResourceManager.GetString("WebPageLogicFromApplicationOpen", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLgoicTheKeyAttributeIsnotSet {
            get {
                return ResourceManager.GetString("WebPageSearchLgoicTheKeyAttributeIsnotSet", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicAttribute1ShouldSet {
            get {
                return ResourceManager.GetString("WebPageSearchLogicAttribute1ShouldSet", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicCantGetDocWithPositionFind {
            get {
                return ResourceManager.GetString("WebPageSearchLogicCantGetDocWithPositionFind", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicCantGetPositionFinder {
            get {
                return ResourceManager.GetString("WebPageSearchLogicCantGetPositionFinder", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicCantGetPositionFinderInDoc {
            get {
                return ResourceManager.GetString("WebPageSearchLogicCantGetPositionFinderInDoc", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicDocumentIsNull {
            get {
                return ResourceManager.GetString("WebPageSearchLogicDocumentIsNull", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicGeometryShouldSet {
            get {
                return ResourceManager.GetString("WebPageSearchLogicGeometryShouldSet", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicIdIsNotCorrect {
            get {
                return ResourceManager.GetString("WebPageSearchLogicIdIsNotCorrect", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicInvalidSqlStat {
            get {
                return ResourceManager.GetString("WebPageSearchLogicInvalidSqlStat", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicIsIsNotGuid {
            get {
                return ResourceManager.GetString("WebPageSearchLogicIsIsNotGuid", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicNoPositionFinderEntryFound {
            get {
                return ResourceManager.GetString("WebPageSearchLogicNoPositionFinderEntryFound", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicNoRenritorDoc {
            get {
                return ResourceManager.GetString("WebPageSearchLogicNoRenritorDoc", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicPrimaryKeyShouldSet {
            get {
                return ResourceManager.GetString("WebPageSearchLogicPrimaryKeyShouldSet", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicTest {
            get {
                return ResourceManager.GetString("WebPageSearchLogicTest", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicTheGeometryAttribute {
            get {
                return ResourceManager.GetString("WebPageSearchLogicTheGeometryAttribute", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicTheTableDoesnotExist {
            get {
                return ResourceManager.GetString("WebPageSearchLogicTheTableDoesnotExist", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhileGetPositionFinderEntries {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhileGetPositionFinderEntries", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhileGetPositionFinderMeta {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhileGetPositionFinderMeta", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderCheckFeatureList {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderCheckFeatureList", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderExecuteFlatSearch {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderExecuteFlatSearch", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderExecutePluginSearch {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderExecutePluginSearch", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderExecuteSearch {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderExecuteSearch", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderMapHighlightFeatures {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderMapHighlightFeatures", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderMapZoomGoto {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderMapZoomGoto", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderPfeExe {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderPfeExe", resourceCulture);
            }
        }
        
        internal static string WebPageSearchLogicWhilePositionFinderUnmark {
            get {
                return ResourceManager.GetString("WebPageSearchLogicWhilePositionFinderUnmark", resourceCulture);
            }
        }
    }
}

#pragma warning restore 1591
