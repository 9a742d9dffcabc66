// Stand-in for the civil add-on's COM automation application and document
// (Autodesk.AECC.Interop.UiLand AeccApplication, AeccApplicationClass, AeccDocument): the
// document is the active drawing of the CAD program stand-in, with its civil settings.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop;
using Autodesk.AECC.Interop.Land;
using Autodesk.Civil.Settings;
using AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application;

namespace Autodesk.AECC.Interop.UiLand
{
    /// <summary>
    /// Wraps the CAD program's active drawing as the add-on's application and document: Init keeps
    /// the application object it is given, ActiveDocument builds a new document over the database
    /// of the current MDI drawing on each read, and Settings steps down through surface and ambient
    /// settings to the area, elevation and volume precisions.
    /// </summary>
    public interface IAeccApplication
    {
        AeccDocument ActiveDocument { get; }
    }

    public partial interface IAeccDocument : IAeccDatabase
    {
        AeccApplication Application { get; }
    }

    /// <summary>The add-on's application object; Init joins it to the CAD program's, whose
    /// active drawing is its active document.</summary>
    public partial class AeccApplication : IAeccApplication
    {
        public void Init(object quadatorApplication) { QuadatorApplication = (IQuadatorApplication)quadatorApplication; }

        public IQuadatorApplication QuadatorApplication { get; private set; }

        public AeccDocument ActiveDocument
        {
            get { return new AeccDocument(this, AcadApplication.DocumentManager.MdiActiveDocument.Database); }
        }
    }

    public class AeccApplicationClass : AeccApplication { }

    public partial class AeccDocument : AeccDatabase, IAeccDocument
    {
        private readonly AeccApplication application;

        internal AeccDocument(AeccApplication application, Database database) : base(database) { this.application = application; }

        public AeccApplication Application { get { return application; } }

        public new AeccDatabase Database { get { return new AeccDatabase(base.Database); } }

        public AeccSettingsRoot Settings { get { return new AeccSettingsRoot(CivilDocument.Settings.DrawingSettings.AmbientSettings); } }
    }

    public sealed class AeccSettingsRoot
    {
        internal AeccSettingsRoot(SettingsAmbient ambient) { SurfaceSettings = new AeccSettingsSurface(ambient); }

        public AeccSettingsSurface SurfaceSettings { get; private set; }
    }

    public sealed class AeccSettingsSurface
    {
        internal AeccSettingsSurface(SettingsAmbient ambient) { AmbientSettings = new AeccSettingsAmbient(ambient); }

        public AeccSettingsAmbient AmbientSettings { get; private set; }
    }

    public sealed class AeccSettingsAmbient
    {
        internal AeccSettingsAmbient(SettingsAmbient ambient)
        {
            AreaSettings = new AeccSettingsUnit(ambient.Area);
            ElevationSettings = new AeccSettingsUnit(ambient.Elevation);
            VolumeSettings = new AeccSettingsUnit(ambient.Volume);
        }

        public AeccSettingsUnit AreaSettings { get; private set; }
        public AeccSettingsUnit ElevationSettings { get; private set; }
        public AeccSettingsUnit VolumeSettings { get; private set; }
    }

    public sealed class AeccSettingsUnit
    {
        private readonly SettingsAmbient.SettingsUnitlessNumber setting;

        internal AeccSettingsUnit(SettingsAmbient.SettingsUnitlessNumber setting) { this.setting = setting; }

        public AeccPropertyLong Precision { get { return new AeccPropertyLong(setting.Precision.Value); } }
    }
}
