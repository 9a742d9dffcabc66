// Stand-in for the map add-on's task pane host of the survey panel (102): host command MAPSURVEYPANEL
// makes the task pane window and calls the panel's bridge, AcMapSurvey.SurveyBridge.CreateTaskPanel,
// with its handle as the add-on does (the bridge assembly is loaded by name), then tells the panel a
// drawing is loaded (OnLoadDwg). The pane stays open after the end of input until it is closed.
using System;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.Gis.Map
{
    public sealed class SurveyTaskPane
    {
        [CommandMethod("MAPHOST", "MAPSURVEYPANEL", CommandFlags.Modal)]
        public void ShowSurveyPanel()
        {
            Type bridge = Assembly.Load("AcMapSurvey").GetType("AcMapSurvey.SurveyBridge", true);
            var pane = new Form { Text = "Survey", Width = 320, Height = 560 };
            pane.Show();
            bridge.GetMethod("CreateTaskPanel").Invoke(null, new object[] { pane.Handle });
            bridge.GetMethod("OnLoadDwg").Invoke(null, null);
        }
    }
}
