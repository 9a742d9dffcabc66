/*
 * Registers four modal Map commands that read feature-source, schema, class, extension, join or
 * layer-handle strings from the command line, then open a JoinsForm dialog or add a calculated
 * property through AcMapCalculationHelper. Each command stops prompting at the first prompt that
 * does not return OK, and then does nothing further. Before any change, CanLayerBeChanged asks the
 * helper whether the layer's extension may be altered, and writes a message when it may not.
 * Initialize and Terminate share the static s_bModuleLoaded flag, so the UI module is unloaded
 * only when this class's Initialize loaded it.
 */
using System;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Connections.Capabilities;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.Constants;

namespace Autodesk.Gis.Map.UI.DataExtension
{
    public partial class AcMapDataExtensionApp : IExtensionApplication
    {
        /// <summary>
        /// Set only by Initialize after its own load attempt. It stays false when the module was
        /// already loaded, so Terminate leaves such a module in place.
        /// </summary>
        private static bool s_bModuleLoaded;

        public virtual void Initialize()
        {
            // A module that is already loaded is left alone, and s_bModuleLoaded keeps its default
            // false value.
            if (SystemObjects.DynamicLinker.IsModuleLoaded(Resource.AcMapDataExtensionUI))
                return;
            SystemObjects.DynamicLinker.LoadModule(Resource.AcMapDataExtensionUI, true, true);
            // Records whether the first load worked. The second LoadModule call differs only in
            // its last argument and runs only on success.
            s_bModuleLoaded = SystemObjects.DynamicLinker.IsModuleLoaded(Resource.AcMapDataExtensionUI);
            if (s_bModuleLoaded)
                SystemObjects.DynamicLinker.LoadModule(Resource.AcMapDataExtensionUI, true, false);
        }

        public virtual void Terminate()
        {
            if (s_bModuleLoaded)
                SystemObjects.DynamicLinker.UnloadModule(Resource.AcMapDataExtensionUI, false);
        }

        [CommandMethod("AcMapDataExtensionUI", "MapDefineJoin", CommandFlags.Modal)]
        public static void DefineJoinCmd()
        {
            // The prompt order fixes the input indices: 0 is the source, 1 the schema, 2 the class
            // and 3 the layer handle.
            string[] strPromptText = { Resource.String("PromptFeatureSourceName"), Resource.String("PromptSchemaName"), 
                                      Resource.String("PromptFeatureClassName"), Resource.String("PromptForLayerHandle") };
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            string[] strUserInput = new string[strPromptText.Length];
            bool bError = false;
            // The loop stops at the first prompt whose status is not OK, for example a cancel.
            // Later entries stay null, and bError skips all further work.
            for (int ni = 0; ni < strPromptText.Length && !bError; ++ni)
            {
                PromptResult res = ed.GetString(strPromptText[ni]);
                if (PromptStatus.OK == res.Status)
                    strUserInput[ni] = res.StringResult;
                else
                    bError = true;
            }
            // Because && short-circuits, the layer check runs only when all four inputs were read.
            if (!bError && CanLayerBeChanged(strUserInput[3]))
            {
                JoinsForm dlg = new JoinsForm();
                // An empty extension name selects the four-argument InitializeToDefine. Otherwise
                // the name found is passed as a fifth argument.
                string strExtensionName = AcMapCalculationHelper.GetExtensionName(strUserInput[3]);
                if (0 == strExtensionName.Length)
                    dlg.InitializeToDefine(strUserInput[0], strUserInput[1], strUserInput[2], strUserInput[3]);
                else
                    dlg.InitializeToDefine(strUserInput[0], strUserInput[1], strUserInput[2], strUserInput[3], strExtensionName);
                dlg.ShowDialog();
                // Once the modal dialog closes, focus is passed back through Module1.SetFocus with
                // the window from adsw_quadatorDocWnd.
                Module1.SetFocus(Module1.adsw_quadatorDocWnd());
            }
        }

        [CommandMethod("AcMapDataExtensionUI", "MapDefineCalculation", CommandFlags.Modal)]
        public static void DefineCalculationCmd()
        {
            string[] strPromptText = { Resource.String("PromptFeatureSourceName"), Resource.String("PromptSchemaName"), 
                                      Resource.String("PromptFeatureClassName"), Resource.String("PromptForLayerHandleCalculation") };
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            string[] strUserInput = new string[strPromptText.Length];
            bool bError = false;
            for (int ni = 0; ni < strPromptText.Length && !bError; ++ni)
            {
                PromptResult res = ed.GetString(strPromptText[ni]);
                if (PromptStatus.OK == res.Status)
                    strUserInput[ni] = res.StringResult;
                else
                    bError = true;
            }
            if (!bError)
            {
                // Validation comes before the layer check, so invalid data only writes
                // ErrorInvalidInputData and CanLayerBeChanged is never called. Valid data still
                // needs CanLayerBeChanged before AddCalculatedProperty runs.
                if (!AcMapCalculationHelper.AreParamsValidForAddCalculation(strUserInput[0], strUserInput[1], strUserInput[2], strUserInput[3]))
                    ed.WriteMessage(Resource.String("ErrorInvalidInputData"));
				else if (CanLayerBeChanged(strUserInput[3]))
                    AcMapCalculationHelper.AddCalculatedProperty(strUserInput[0], strUserInput[1], strUserInput[2], strUserInput[3]);
            }
        }

        [CommandMethod("AcMapDataExtensionUI", "MapAppendJoin", CommandFlags.Modal)]
        public static void AppendJoinCmd()
        {
            // Only two inputs are read here: index 0 is the source and index 1 is the extension
            // name.
            string[] strPromptText = { Resource.String("PromptFeatureSourceName"), Resource.String("PromptExtensionName") };
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            string[] strUserInput = new string[strPromptText.Length];
            bool bError = false;
            for (int ni = 0; ni < strPromptText.Length && !bError; ++ni)
            {
                PromptResult res = ed.GetString(strPromptText[ni]);
                if (PromptStatus.OK == res.Status)
                    strUserInput[ni] = res.StringResult;
                else
                    bError = true;
            }
            // No layer handle is prompted. GetLayerIdHandle looks it up from the source and
            // extension name, and CanLayerBeChanged checks that result.
            if (!bError && CanLayerBeChanged(AcMapCalculationHelper.GetLayerIdHandle(strUserInput[0], strUserInput[1])))
            {
                JoinsForm dlg = new JoinsForm();
                dlg.InitializeToAppend(strUserInput[0], strUserInput[1]);
                dlg.ShowDialog();
                Module1.SetFocus(Module1.adsw_quadatorDocWnd());
            }
        }

        [CommandMethod("AcMapDataExtensionUI", "MapEditJoin", CommandFlags.Modal)]
        public static void EditJoinCmd()
        {
            // Three inputs are read: source, extension name and join name, at indices 0 to 2.
            string[] strPromptText = { Resource.String("PromptFeatureSourceName"), Resource.String("PromptExtensionName"), 
                                      Resource.String("PromptJoinName")};
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            string[] strUserInput = new string[strPromptText.Length];
            bool bError = false;
            for (int ni = 0; ni < strPromptText.Length && !bError; ++ni)
            {
                PromptResult res = ed.GetString(strPromptText[ni]);
                if (PromptStatus.OK == res.Status)
                    strUserInput[ni] = res.StringResult;
                else
                    bError = true;
            }
            // As in AppendJoinCmd, the layer handle comes from the source and extension name, not
            // from a prompt.
            if (!bError && CanLayerBeChanged(AcMapCalculationHelper.GetLayerIdHandle(strUserInput[0], strUserInput[1])))
            {
                JoinsForm dlg = new JoinsForm();
                dlg.InitializeToEdit(strUserInput[0], strUserInput[1], strUserInput[2]);
                dlg.ShowDialog();
                Module1.SetFocus(Module1.adsw_quadatorDocWnd());
            }
        }

        /// <summary>
        /// Turns the helper's integer status into a yes or no answer. Only 0 permits the change.
        /// The values 1 and -1 each write their own resource message, and any other value writes
        /// ErrorInvalidInputData. Each refusal writes exactly one message and returns false.
        /// </summary>
        private static bool CanLayerBeChanged(string strLayerHandle)
        {
            bool bRes = false;
            int ret = AcMapCalculationHelper.CanExtensionBeChanged(strLayerHandle);
            switch (ret)
            {
                case 0:
                    bRes = true;
                    break;
                case 1:
                    WriteMessage(Resource.String("ErrorOutstandingEdits"));
                    break;
                case -1:
                    WriteMessage(Resource.String("ErrorDataSourceOffline"));
                    break;
                default:
                    WriteMessage(Resource.String("ErrorInvalidInputData"));
                    break;
            }
            return bRes;
        }

        public AcMapDataExtensionApp() 
            : base() { }

    }
}
