// Stand-in for the civil add-on's survey automation (Autodesk.AECC.Interop.Survey and .UiSurvey:
// survey application, document, projects and figures) as the breakline reports read it. The
// stand-in keeps no survey data: the document has no projects.
using System.Collections;
using System.Collections.Generic;
using Autodesk.AECC.Interop.Land;
using Autodesk.AutoCAD.Interop;

namespace Autodesk.AECC.Interop.Survey
{
    public interface IAeccSurveyFigure
    {
        string Name { get; }
        bool IsBreakline();
        bool IsInDrawing(object database);
    }

    public interface IAeccSurveyProject
    {
        string Name { get; }
        string Path { get; }
        string ProjectGUID { get; }
        IEnumerable Figures { get; }
        void OpenEx(bool readOnly);
        void Close();
    }
}

namespace Autodesk.AECC.Interop.UiSurvey
{
    using Autodesk.AECC.Interop.Survey;

    public interface IAeccSurveyDocument
    {
        IAeccSurveyProject CurrentProject { get; }
        IEnumerable Projects { get; }
    }

    public interface IAeccSurveyApplication
    {
        IAeccSurveyDocument ActiveDocument { get; }
    }

    public class AeccSurveyApplication : IAeccSurveyApplication
    {
        public void Init(object quadatorApplication) { }

        public IAeccSurveyDocument ActiveDocument { get { return new AeccSurveyDocument(); } }
    }

    public class AeccSurveyDocument : IAeccSurveyDocument
    {
        public IAeccSurveyProject CurrentProject { get { return null; } }

        public IEnumerable Projects { get { return new List<IAeccSurveyProject>(); } }
    }
}
