namespace Resources {
    /// <summary>
    ///   Una classe di risorse fortemente tipizzata per la ricerca di stringhe con come impostazione locale.
    /// </summary>
    // Questa classe è stata generata automaticamente dalla classe StronglyTypedResourceBuilder
    // tramite uno strumento quale ResGen o Visual Studio.
    // Per aggiungere o rimuovere un membro, modificare il file con estensione ResX ed eseguire nuovamente ResGen
    // con l'opzione /str oppure ricompilare il progetto VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Resource {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resource() {
        }
        
        /// <summary>
        ///   Restituisce la cache di ResourceManager creata dalla classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Resources.Resource", typeof(Resource).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le ricerche di risorse
        ///   eseguite mediante questa classe di risorse fortemente tipizzata.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        public static string AdminDataProvider {
            get {
                return ResourceManager.GetString("AdminDataProvider", resourceCulture);
            }
        }
        
        public static string AdminDefinePassword {
            get {
                return ResourceManager.GetString("AdminDefinePassword", resourceCulture);
            }
        }
        
        public static string AdminDefineUsername {
            get {
                return ResourceManager.GetString("AdminDefineUsername", resourceCulture);
            }
        }
        
        public static string AdminGettingstarted {
            get {
                return ResourceManager.GetString("AdminGettingstarted", resourceCulture);
            }
        }
        
        public static string AdminIISSettings {
            get {
                return ResourceManager.GetString("AdminIISSettings", resourceCulture);
            }
        }
        
        public static string AdminMapGuideProject {
            get {
                return ResourceManager.GetString("AdminMapGuideProject", resourceCulture);
            }
        }
        
        public static string AdminRemoveReadOnly {
            get {
                return ResourceManager.GetString("AdminRemoveReadOnly", resourceCulture);
            }
        }
        
        public static string AdminRunRenritorWeb {
            get {
                return ResourceManager.GetString("AdminRunRenritorWeb", resourceCulture);
            }
        }
        
        public static string AdminSettingsSaved {
            get {
                return ResourceManager.GetString("AdminSettingsSaved", resourceCulture);
            }
        }
        
        public static string AdminRenritorData {
            get {
                return ResourceManager.GetString("AdminRenritorData", resourceCulture);
            }
        }
        
        public static string AdminRenritorDatabaseSettings {
            get {
                return ResourceManager.GetString("AdminRenritorDatabaseSettings", resourceCulture);
            }
        }
        
        public static string AdminRenritorDataWeb {
            get {
                return ResourceManager.GetString("AdminRenritorDataWeb", resourceCulture);
            }
        }
        
        public static string AdminValidateUserSettings {
            get {
                return ResourceManager.GetString("AdminValidateUserSettings", resourceCulture);
            }
        }
        
        public static string AdminVerifyFileExists {
            get {
                return ResourceManager.GetString("AdminVerifyFileExists", resourceCulture);
            }
        }
        
        public static string ApplicationNewerThanProcedures {
            get {
                return ResourceManager.GetString("ApplicationNewerThanProcedures", resourceCulture);
            }
        }
        
        public static string areaPropertiesLabelResource {
            get {
                return ResourceManager.GetString("areaPropertiesLabelResource", resourceCulture);
            }
        }
        
        public static string BackToWorkspaceselection {
            get {
                return ResourceManager.GetString("BackToWorkspaceselection", resourceCulture);
            }
        }
        
        public static string circlePropertiesLabelResource {
            get {
                return ResourceManager.GetString("circlePropertiesLabelResource", resourceCulture);
            }
        }
        
        public static string DigitizeDimensionLine {
            get {
                return ResourceManager.GetString("DigitizeDimensionLine", resourceCulture);
            }
        }
        
        public static string DigitizeMarkingLine {
            get {
                return ResourceManager.GetString("DigitizeMarkingLine", resourceCulture);
            }
        }
        
        public static string DigitizeMarkingPoints {
            get {
                return ResourceManager.GetString("DigitizeMarkingPoints", resourceCulture);
            }
        }
        
        public static string DimensioningArea {
            get {
                return ResourceManager.GetString("DimensioningArea", resourceCulture);
            }
        }
        
        public static string DimensioningDigitize {
            get {
                return ResourceManager.GetString("DimensioningDigitize", resourceCulture);
            }
        }
        
        public static string DimensioningDigitizeALine {
            get {
                return ResourceManager.GetString("DimensioningDigitizeALine", resourceCulture);
            }
        }
        
        public static string DimensioningDigitizeStop {
            get {
                return ResourceManager.GetString("DimensioningDigitizeStop", resourceCulture);
            }
        }
        
        public static string DimensioningLineString {
            get {
                return ResourceManager.GetString("DimensioningLineString", resourceCulture);
            }
        }
        
        public static string DimensioningMarkingText {
            get {
                return ResourceManager.GetString("DimensioningMarkingText", resourceCulture);
            }
        }
        
        public static string DimensioningSnapCircle {
            get {
                return ResourceManager.GetString("DimensioningSnapCircle", resourceCulture);
            }
        }
        
        public static string DimensioningSnapRatioErrorMessage {
            get {
                return ResourceManager.GetString("DimensioningSnapRatioErrorMessage", resourceCulture);
            }
        }
        
        public static string DimensioningStopDigitizing {
            get {
                return ResourceManager.GetString("DimensioningStopDigitizing", resourceCulture);
            }
        }
        
        public static string DimensioningTextSizeErrorMessage {
            get {
                return ResourceManager.GetString("DimensioningTextSizeErrorMessage", resourceCulture);
            }
        }
        
        public static string DimensionNewLayerEmpty {
            get {
                return ResourceManager.GetString("DimensionNewLayerEmpty", resourceCulture);
            }
        }
        
        public static string DimensionNewLayerName {
            get {
                return ResourceManager.GetString("DimensionNewLayerName", resourceCulture);
            }
        }
        
        public static string DimensionPromptNewLayer {
            get {
                return ResourceManager.GetString("DimensionPromptNewLayer", resourceCulture);
            }
        }
        
        public static string DocumentLoadLabel {
            get {
                return ResourceManager.GetString("DocumentLoadLabel", resourceCulture);
            }
        }
        
        public static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }
        
        public static string ErrorInvalidLoginInfo {
            get {
                return ResourceManager.GetString("ErrorInvalidLoginInfo", resourceCulture);
            }
        }
        
        public static string Exception_CanNotInitiateObject {
            get {
                return ResourceManager.GetString("Exception_CanNotInitiateObject", resourceCulture);
            }
        }
        
        public static string Exception_IntegrateWindowsAuthentication {
            get {
                return ResourceManager.GetString("Exception_IntegrateWindowsAuthentication", resourceCulture);
            }
        }
        
        public static string Exception_MapTimeOut {
            get {
                return ResourceManager.GetString("Exception_MapTimeOut", resourceCulture);
            }
        }
        
        public static string Exception_NoAdminAction {
            get {
                return ResourceManager.GetString("Exception_NoAdminAction", resourceCulture);
            }
        }
        
        public static string Exception_NoDisplayModelMap {
            get {
                return ResourceManager.GetString("Exception_NoDisplayModelMap", resourceCulture);
            }
        }
        
        public static string Exception_NoDocumentGUID {
            get {
                return ResourceManager.GetString("Exception_NoDocumentGUID", resourceCulture);
            }
        }
        
        public static string Exception_NoParameterAction {
            get {
                return ResourceManager.GetString("Exception_NoParameterAction", resourceCulture);
            }
        }
        
        public static string Exception_NotAllLoginInformationProvided {
            get {
                return ResourceManager.GetString("Exception_NotAllLoginInformationProvided", resourceCulture);
            }
        }
        
        public static string Exception_NoWorkspace {
            get {
                return ResourceManager.GetString("Exception_NoWorkspace", resourceCulture);
            }
        }
        
        public static string Exception_UrlActionPostParamParseError {
            get {
                return ResourceManager.GetString("Exception_UrlActionPostParamParseError", resourceCulture);
            }
        }
        
        public static string Exception_URLInvokingException {
            get {
                return ResourceManager.GetString("Exception_URLInvokingException", resourceCulture);
            }
        }
        
        public static string ExceptionCommand {
            get {
                return ResourceManager.GetString("ExceptionCommand", resourceCulture);
            }
        }
        
        public static string ExceptionErrorMessage {
            get {
                return ResourceManager.GetString("ExceptionErrorMessage", resourceCulture);
            }
        }
        
        public static string ExceptionErrorStackTrace {
            get {
                return ResourceManager.GetString("ExceptionErrorStackTrace", resourceCulture);
            }
        }
        
        public static string ExceptionErrorTitle {
            get {
                return ResourceManager.GetString("ExceptionErrorTitle", resourceCulture);
            }
        }
        
        public static string ExceptionExtraMessage {
            get {
                return ResourceManager.GetString("ExceptionExtraMessage", resourceCulture);
            }
        }
        
        public static string ExceptionGetLoginInfo {
            get {
                return ResourceManager.GetString("ExceptionGetLoginInfo", resourceCulture);
            }
        }
        
        public static string ExceptionSystemUserSettingError {
            get {
                return ResourceManager.GetString("ExceptionSystemUserSettingError", resourceCulture);
            }
        }
        
        public static string ExceptionRenritorErrorEncounter {
            get {
                return ResourceManager.GetString("ExceptionRenritorErrorEncounter", resourceCulture);
            }
        }
        
        public static string ExceptionRenritorErrorInformation {
            get {
                return ResourceManager.GetString("ExceptionRenritorErrorInformation", resourceCulture);
            }
        }
        
        public static string ExceptionUnhandleEx {
            get {
                return ResourceManager.GetString("ExceptionUnhandleEx", resourceCulture);
            }
        }
        
        public static string ExceptionUnkownExceptionOccur {
            get {
                return ResourceManager.GetString("ExceptionUnkownExceptionOccur", resourceCulture);
            }
        }
        
        public static string ExecuteNotLogIn {
            get {
                return ResourceManager.GetString("ExecuteNotLogIn", resourceCulture);
            }
        }
        
        public static string FeatureEditingUpdateError {
            get {
                return ResourceManager.GetString("FeatureEditingUpdateError", resourceCulture);
            }
        }
        
        public static string FileUploadError {
            get {
                return ResourceManager.GetString("FileUploadError", resourceCulture);
            }
        }
        
        public static string FileUploadSuccess {
            get {
                return ResourceManager.GetString("FileUploadSuccess", resourceCulture);
            }
        }
        
        public static string fillCirclePropertiesLabelResource {
            get {
                return ResourceManager.GetString("fillCirclePropertiesLabelResource", resourceCulture);
            }
        }
        
        public static string fillRectPropertiesLabelResource {
            get {
                return ResourceManager.GetString("fillRectPropertiesLabelResource", resourceCulture);
            }
        }
        
        public static string FlatsearchIsInvalid {
            get {
                return ResourceManager.GetString("FlatsearchIsInvalid", resourceCulture);
            }
        }
        
        public static string Helpchange_password_form_dialog_box {
            get {
                return ResourceManager.GetString("Helpchange_password_form_dialog_box", resourceCulture);
            }
        }
        
        public static string Helpresult_form_dialog_box {
            get {
                return ResourceManager.GetString("Helpresult_form_dialog_box", resourceCulture);
            }
        }
        
        public static string InfoTBClientsInMemory {
            get {
                return ResourceManager.GetString("InfoTBClientsInMemory", resourceCulture);
            }
        }
        
        public static string InvalidLayerName {
            get {
                return ResourceManager.GetString("InvalidLayerName", resourceCulture);
            }
        }
        
        public static string LayerNameDuplicate {
            get {
                return ResourceManager.GetString("LayerNameDuplicate", resourceCulture);
            }
        }
        
        public static string LayerNameTooLong {
            get {
                return ResourceManager.GetString("LayerNameTooLong", resourceCulture);
            }
        }
        
        public static string linePropertiesLabelResource {
            get {
                return ResourceManager.GetString("linePropertiesLabelResource", resourceCulture);
            }
        }
        
        public static string LoginYouAreAlreadyLoggedIn {
            get {
                return ResourceManager.GetString("LoginYouAreAlreadyLoggedIn", resourceCulture);
            }
        }
        
        public static string MainFailedToConnectToMG {
            get {
                return ResourceManager.GetString("MainFailedToConnectToMG", resourceCulture);
            }
        }
        
        public static string MainInvalidPwd {
            get {
                return ResourceManager.GetString("MainInvalidPwd", resourceCulture);
            }
        }
        
        public static string MainPageTitle {
            get {
                return ResourceManager.GetString("MainPageTitle", resourceCulture);
            }
        }
        
        public static string MainReturnTo {
            get {
                return ResourceManager.GetString("MainReturnTo", resourceCulture);
            }
        }
        
        public static string MainSessionHasAbandoned {
            get {
                return ResourceManager.GetString("MainSessionHasAbandoned", resourceCulture);
            }
        }
        
        public static string MainTBWebLoginPage {
            get {
                return ResourceManager.GetString("MainTBWebLoginPage", resourceCulture);
            }
        }
        
        public static string MainUnrecognizedWebLayout {
            get {
                return ResourceManager.GetString("MainUnrecognizedWebLayout", resourceCulture);
            }
        }
        
        public static string MainWorkspace {
            get {
                return ResourceManager.GetString("MainWorkspace", resourceCulture);
            }
        }
        
        public static string MapGuideLocale {
            get {
                return ResourceManager.GetString("MapGuideLocale", resourceCulture);
            }
        }
        
        public static string MapGuideSessionExpired {
            get {
                return ResourceManager.GetString("MapGuideSessionExpired", resourceCulture);
            }
        }
        
        public static string MgAuthenticationFailed {
            get {
                return ResourceManager.GetString("MgAuthenticationFailed", resourceCulture);
            }
        }
        
        public static string NoDataFound {
            get {
                return ResourceManager.GetString("NoDataFound", resourceCulture);
            }
        }
        
        public static string NotValidLogin {
            get {
                return ResourceManager.GetString("NotValidLogin", resourceCulture);
            }
        }
        
        public static string OptionsHidden {
            get {
                return ResourceManager.GetString("OptionsHidden", resourceCulture);
            }
        }
        
        public static string OptionsVisible {
            get {
                return ResourceManager.GetString("OptionsVisible", resourceCulture);
            }
        }
        
        public static string PleaseSpecifyCoordinateSystem {
            get {
                return ResourceManager.GetString("PleaseSpecifyCoordinateSystem", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultAttribute1ShouldBeSet {
            get {
                return ResourceManager.GetString("PositionFinderDataResultAttribute1ShouldBeSet", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultFeatureId {
            get {
                return ResourceManager.GetString("PositionFinderDataResultFeatureId", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultItem {
            get {
                return ResourceManager.GetString("PositionFinderDataResultItem", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultPFEDataMissing {
            get {
                return ResourceManager.GetString("PositionFinderDataResultPFEDataMissing", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultPFMDocumentId {
            get {
                return ResourceManager.GetString("PositionFinderDataResultPFMDocumentId", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultPFMStatement {
            get {
                return ResourceManager.GetString("PositionFinderDataResultPFMStatement", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultPleaseSelectItem {
            get {
                return ResourceManager.GetString("PositionFinderDataResultPleaseSelectItem", resourceCulture);
            }
        }
        
        public static string PositionFinderDataResultRecords {
            get {
                return ResourceManager.GetString("PositionFinderDataResultRecords", resourceCulture);
            }
        }
        
        public static string PositionFinderSessionExpired {
            get {
                return ResourceManager.GetString("PositionFinderSessionExpired", resourceCulture);
            }
        }
        
        public static string ProceduresNewerThanApplication {
            get {
                return ResourceManager.GetString("ProceduresNewerThanApplication", resourceCulture);
            }
        }
        
        public static string rectanglePropertiesLabelResource {
            get {
                return ResourceManager.GetString("rectanglePropertiesLabelResource", resourceCulture);
            }
        }
        
        public static string RedingArea {
            get {
                return ResourceManager.GetString("RedingArea", resourceCulture);
            }
        }
        
        public static string RedingLineString {
            get {
                return ResourceManager.GetString("RedingLineString", resourceCulture);
            }
        }
        
        public static string RedingText {
            get {
                return ResourceManager.GetString("RedingText", resourceCulture);
            }
        }
        
        public static string RedlingCircle {
            get {
                return ResourceManager.GetString("RedlingCircle", resourceCulture);
            }
        }
        
        public static string RedlingCircleArea {
            get {
                return ResourceManager.GetString("RedlingCircleArea", resourceCulture);
            }
        }
        
        public static string RedlingSymbol {
            get {
                return ResourceManager.GetString("RedlingSymbol", resourceCulture);
            }
        }
        
        public static string RedliningBtnDigitizeValue {
            get {
                return ResourceManager.GetString("RedliningBtnDigitizeValue", resourceCulture);
            }
        }
        
        public static string RedliningExportAlert {
            get {
                return ResourceManager.GetString("RedliningExportAlert", resourceCulture);
            }
        }
        
        public static string RedliningExportButton {
            get {
                return ResourceManager.GetString("RedliningExportButton", resourceCulture);
            }
        }
        
        public static string UploadFileToServer {
            get {
                return ResourceManager.GetString("UploadFileToServer", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderChoose {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderChoose", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderDocument {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderDocument", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlataNullValueForTBPostionFinderDocumentID {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlataNullValueForTBPostionFinderDocumentID", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatCantGetPositionfinderEntry {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatCantGetPositionfinderEntry", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatClear {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatClear", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatFind {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatFind", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatFound {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatFound", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatIdIsNotCorrect {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatIdIsNotCorrect", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatNoRecordFound {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatNoRecordFound", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatNoTBPositionFinderMeta {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatNoTBPositionFinderMeta", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatNothingFound {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatNothingFound", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatNothingIsNotAccepted {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatNothingIsNotAccepted", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatNoValueForTBDocumentID {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatNoValueForTBDocumentID", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatNoWebGisSession {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatNoWebGisSession", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatNullValueForTBPositionFinder {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatNullValueForTBPositionFinder", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderFlatRenritorWebClientIsNull {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderFlatRenritorWebClientIsNull", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderInvalidQuery {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderInvalidQuery", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderNoData {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderNoData", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderNoValueForTBDocumentID {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderNoValueForTBDocumentID", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderPluginInvalidSQLStatement {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderPluginInvalidSQLStatement", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderPluginNullValueForPluginAssemblyName {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderPluginNullValueForPluginAssemblyName", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderPluginNullValueForPluginClassName {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderPluginNullValueForPluginClassName", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderPluginNullValueForPluginNamespace {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderPluginNullValueForPluginNamespace", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderPluginNullValueForTBPositionFinder {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderPluginNullValueForTBPositionFinder", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderPluginNullValueForTBPostionFinderDocumentID {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderPluginNullValueForTBPostionFinderDocumentID", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderPluginParameterDescription1ShouldBeSet {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderPluginParameterDescription1ShouldBeSet", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderQuery {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderQuery", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardCannotDisplay {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardCannotDisplay", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardCantGetPositionFinderEntry {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardCantGetPositionFinderEntry", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardChoose {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardChoose", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardClear {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardClear", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardDisplay {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardDisplay", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardDisplaySomething {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardDisplaySomething", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardExecuteFirst {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardExecuteFirst", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardHighlighFeature {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardHighlighFeature", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardIdIsNotCorrect {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardIdIsNotCorrect", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardInputValue {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardInputValue", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardNoData {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardNoData", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardNoMatch {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardNoMatch", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardNoTBPositionFinderMetaParameters {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardNoTBPositionFinderMetaParameters", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardNothingIsAccepted {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardNothingIsAccepted", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardNoValueForTBDocumentID {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardNoValueForTBDocumentID", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardNullValueForTBPositionDocument {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardNullValueForTBPositionDocument", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardNullValueForTBPositionFinder {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardNullValueForTBPositionFinder", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardSearchInputElement {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardSearchInputElement", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardSelect {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardSelect", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardSelectItem {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardSelectItem", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardTBPositionFinderStatement {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardTBPositionFinderStatement", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardTBPositioniFinder {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardTBPositioniFinder", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardTBPosNoGeoForSearch1 {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardTBPosNoGeoForSearch1", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardTBPosNoGeoForSearch2 {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardTBPosNoGeoForSearch2", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardTBPosNoGeoForSearch3 {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardTBPosNoGeoForSearch3", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardTBPosNoGeoForSearch4 {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardTBPosNoGeoForSearch4", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardUnhighlightfeature {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardUnhighlightfeature", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderStandardValueMustBe {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderStandardValueMustBe", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderTitle {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderTitle", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderRenritorWebClientIsNull {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderRenritorWebClientIsNull", resourceCulture);
            }
        }
        
        public static string WebCtrlPositionFinderWait {
            get {
                return ResourceManager.GetString("WebCtrlPositionFinderWait", resourceCulture);
            }
        }
    }
}
