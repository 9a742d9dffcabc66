/*
 * Registers two AutoCAD commands for coordinate system work. MAPCSLIBRARY opens the coordinate
 * system library as a modal dialog and, when it is confirmed, passes the selected definition to
 * AssignCoordinateSystem. MAPCSCREATE prompts for a creation type keyword and hands the answer to
 * InvokeWizardWindow, which opens the matching creation wizard. InvokeWizardWindow records each
 * concrete type in a static field, so the "Last" keyword reopens that wizard later in the same
 * session.
 */
using System;
using System.Windows;
using System.Reflection;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Runtime;
using CS = Autodesk.Gis.Map.CoordinateSystem;
using Autodesk.Gis.Map.CoordinateSystem;
using Autodesk.Gis.UI.CoordinateSystem;
using Autodesk.Gis.UI.CoordinateSystem.Controls;
using Autodesk.Gis.UI.CoordinateSystem.ViewModel;
using Autodesk.Gis.UI.CoordinateSystem.Wizard;
using Autodesk.Gis.UI.WizardFramework.Wizard;
using Autodesk.Gis.Map.ToolUtils;
using Mouse = System.Windows.Input.Mouse;
using Bitmap = System.Windows.Media.Imaging.BitmapImage;


namespace Autodesk.Gis.Map.CoordinateSystem.Commands
{
    public partial class AcMapCoordSysCommand : IExtensionApplication
    {
        /// <summary>
        /// Holds the most recent concrete wizard type chosen in this process. Only
        /// InvokeWizardWindow's concrete branches assign it, so it never holds "Last" and the
        /// "Last" branch recurses just once. It starts as "All" when no wizard has been opened yet.
        /// </summary>
        static string lastUsedCreationType = "All";

        #region IExtensionApplication Members

        public virtual void Initialize()
        {
        }

        public virtual void Terminate()
        {
        }

        #endregion

        /// <summary>
        /// Opens the library with its assign scope set to user-defined definitions.
        /// </summary>
        [CommandMethod("MAPCSLIBRARY")]
        public static void ExecuteLaunchCommand()
        {
            bool inWizard = false;
            Module1.SetHelpAndCipHandler();
            CoordinateSystemLibraryWindow coordinateSystemLibraryWindow = CoordinateSystemLibrary.CreateDefaultWindow(new CoordinateSystemLibrary() { AssignScope = DefinitionType.UserDefined });
            coordinateSystemLibraryWindow.Icon = Icons.MapWpfIcon;
            // ShowModalWindow returns the dialog result as a nullable bool, which is null if the
            // dialog closes without a result.
            bool? modalWindowResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalWindow(coordinateSystemLibraryWindow);
            // With inWizard false, this is true only when the dialog result is true; a false or
            // null result assigns nothing.
            if (modalWindowResult != null && (bool)modalWindowResult != inWizard)
            {
                AssignCoordinateSystem(coordinateSystemLibraryWindow.SelectedDefinition);
            }
        }

        [CommandMethod("MAPCSCREATE")]
        public static void ExecuteCSCreateCommand()
        {
            Module1.SetHelpAndCipHandler();
            Editor editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
            // Strings come from the assembly's embedded resources, using the assembly name plus
            // ".AcMapCoordSysCommand" as the base name.
            System.Resources.ResourceManager re = new System.Resources.ResourceManager(
                         System.Reflection.Assembly.GetExecutingAssembly().GetName().Name + ".AcMapCoordSysCommand",
                         System.Reflection.Assembly.GetExecutingAssembly());

            var prKeyOp = new PromptKeywordOptions(re.GetString("StringSpecifyCreationType"));
            prKeyOp.Keywords.Add("Cs", "Cs", "CS");
            prKeyOp.Keywords.Add("Datum", "Datum", "DATUM");
            prKeyOp.Keywords.Add("Ellipsoid", "Ellipsoid", "ELLIPSOID");
            prKeyOp.Keywords.Add("Geo", "Geo", "GEO");
            prKeyOp.Keywords.Add("GeoPath", "GeoPath", "GEOPATH");
            prKeyOp.Keywords.Add("Category", "Category", "CATEGORY");
            // "All" and "Last" have empty display text and a false visibility flag, but the
            // command line still accepts them when typed.
            prKeyOp.Keywords.Add("All", "All", string.Empty, false, true);
            prKeyOp.Keywords.Add("Last", "Last", string.Empty, false, true);
            // Pressing Enter at the prompt returns "All".
            prKeyOp.Keywords.Default = "All";

            PromptResult pkwResult = editor.GetKeywords(prKeyOp);
            // StringResult holds the global keyword name, which is what InvokeWizardWindow
            // compares against. A cancelled prompt opens nothing.
            if (pkwResult.Status == PromptStatus.OK) InvokeWizardWindow(pkwResult.StringResult);
        }

        /// <summary>
        /// Maps a keyword to a wizard type and shows that wizard modally. An unmatched string
        /// leaves wizardWindow null, so nothing is shown and lastUsedCreationType is not changed.
        /// </summary>
        static void InvokeWizardWindow(string option)
        {
            WizardWindow wizardWindow = null;
            if (option.Equals("Last"))
            {
                InvokeWizardWindow(lastUsedCreationType);//option in this case contains last chosen creation type or keyword
            }
            else if (option.Equals("All"))
            {
                wizardWindow = CSWizardController.CreateWizardWindow();
                // Each branch stores its keyword only after the wizard window has been created, so
                // "Last" replays it.
                lastUsedCreationType = "All";
            }
            else if (option.Equals("Cs"))
            {
                wizardWindow = CSWizardController.CreateWizardWindow(CSWizardType.Cs);
                lastUsedCreationType = "Cs";
            }
            else if (option.Equals("Datum"))
            {
                wizardWindow = CSWizardController.CreateWizardWindow(CSWizardType.Datum);
                lastUsedCreationType = "Datum";
            }
            else if (option.Equals("Ellipsoid"))
            {
                wizardWindow = CSWizardController.CreateWizardWindow(CSWizardType.Ellipsoid);
                lastUsedCreationType = "Ellipsoid";
            }
            else if (option.Equals("Geo"))
            {
                wizardWindow = CSWizardController.CreateWizardWindow(CSWizardType.Geo);
                lastUsedCreationType = "Geo";
            }
            else if (option.Equals("GeoPath"))
            {
                wizardWindow = CSWizardController.CreateWizardWindow(CSWizardType.GeoPath);
                lastUsedCreationType = "GeoPath";
            }
            else if (option.Equals("Category"))
            {
                wizardWindow = CSWizardController.CreateWizardWindow(CSWizardType.Category);
                lastUsedCreationType = "Category";
            }

            if (wizardWindow != null)
            {
                // Keeps the wizard out of the taskbar and gives it the same icon as the library
                // window.
                wizardWindow.ShowInTaskbar = false;
                wizardWindow.Icon = Icons.MapWpfIcon;
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalWindow(wizardWindow);
            }
        }
    }
}
