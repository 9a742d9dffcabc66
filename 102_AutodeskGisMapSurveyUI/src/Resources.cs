// The panel's resources are read under two names: the Designer file's AcMapSurvey.Properties and
// the part's namespace Autodesk.Gis.Map.Survey.Properties; the second reads the first.
namespace Autodesk.Gis.Map.Survey.Properties
{
    internal class Resources : AcMapSurvey.Properties.Resources
    {
    }
}
