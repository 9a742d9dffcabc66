using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Serialization;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.ImportExport;
using Autodesk.Gis.Map.Survey.ImportExport.LandXml;
using Autodesk.Gis.Map.Survey.ImportExport.Utils;
using Autodesk.Gis.Map.Survey.UI.Controls;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Xunit;
using LX = Autodesk.Gis.Map.Survey.ImportExport.LandXML12;

// The extension is loaded at run time by its assembly name: by the survey part's import/export
// (SvObjectLoader) and by the panel's property dialogs (SvUiObjectLoader). The import and export
// processors write into and read from an open engine, which ends at the map add-on's native services
// (README), so the tests give the loaded converters what those processors give them: LandXML read by
// the survey part's own reader and survey records as the engine makes them (rows of its SurveyDB).
public class ExtensionTests
{
    static string Sample(string name) { return Path.Combine(Path.GetDirectoryName(typeof(ExtensionTests).Assembly.Location), "samples", name); }

    static LX.LandXML Load()
    {
        var version = LandXmlFormatType.None;
        return (LX.LandXML)SvLandXmlIo.LoadLandXML(Sample("site.xml"), ref version);
    }

    [Fact]
    public void ALandXmlProjectAndPointGoIntoSurveyRecordsAndThePointIsWrittenBack()
    {
        LX.LandXML landXml = Load();
        var db = new SurveyDB();

        var project = new SurveyProject(db.Project.NewProjectRow());
        SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(landXml.Items.OfType<LX.Project>().Single(), SvObjectLoader.SurveyObjectCreator.GenerateIoObject(project, false));
        Assert.Equal("Site", project.Name);
        // The panel's properties dialog shows the project through the extension's wrapper.
        var ui = (IUiExposeObjectCreator)typeof(SurveyManagerPanel).Assembly.GetType("Autodesk.Gis.Map.Survey.UI.Utils.SvUiObjectLoader")
            .GetProperty("UiExposeObjectCreator", BindingFlags.Public | BindingFlags.Static).GetValue(null);
        Assert.Equal("Site", ui.GenerateUiObject(project)["Name"].Value);

        var point = new SurveyPoint(db.SurveyPoint.NewSurveyPointRow());
        SurveyIoObject io = SvObjectLoader.SurveyObjectCreator.GenerateIoObject(point, null, false);
        SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(landXml.Items.OfType<LX.CgPoints>().Single().CgPoint.Single(), io);
        Assert.Equal(new object[] { "1", "CP", 1000.5, 5000.25, 101.5 }, new object[] { point.Name, point.Code, point.X, point.Y, point.Z });

        point.FullyLoaded = true; // as the engine's data layer marks a point read from the store
        var written = new LX.CgPoint();
        SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(io, written);
        var text = new StringWriter();
        new XmlSerializer(typeof(LX.CgPoint)).Serialize(text, written);
        Assert.Contains("name=\"1\" code=\"CP\"", text.ToString());
        Assert.Contains(">5000.25 1000.5 101.5 </CgPoint>", text.ToString());
    }

    [Fact]
    public void UnitsGoIntoAWritableRecordAndAReadOnlyOneRefusesThem()
    {
        var imperial = (LX.Imperial)Load().Items.OfType<LX.Units>().Single().Item;
        var units = new SurveyUnits(new SurveyDB().Units.NewUnitsRow());

        var ex = Assert.Throws<TargetInvocationException>(() => SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(imperial, SvObjectLoader.SurveyObjectCreator.GenerateIoObject(units)));
        Assert.Equal("InvalidIoOperation", ex.InnerException.Message);

        SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(imperial, SvObjectLoader.SurveyObjectCreator.GenerateIoObject(units, false));
        Assert.Equal("USSurveyFoot", units.LinearUnit);
        Assert.Throws<Exception>(() => SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(imperial, units));

        // The import then sets the file's units its converter holds; the export writes the record back.
        SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(new SvUnits { LinearType = Autodesk.Gis.Map.Shared.AsciiImport.LinearType.USSurveyFoot }, SvObjectLoader.SurveyObjectCreator.GenerateIoObject(units, false));
        var written = new LX.Imperial();
        SvObjectLoader.SurveyObjectUpdater.UpdateFromTo(SvObjectLoader.SurveyObjectCreator.GenerateIoObject(units, false), written);
        var text = new StringWriter();
        new XmlSerializer(typeof(LX.Imperial)).Serialize(text, written);
        Assert.Contains("areaUnit=\"squareFoot\" linearUnit=\"USSurveyFoot\" volumeUnit=\"cubicYard\"", text.ToString());
        Assert.Contains("angularUnit=\"decimal degrees\"", text.ToString());
    }
}
