// Stand-in for the map add-on's managed API: the add-on's application object and the map project
// of each open drawing (made when first asked for, kept as long as its drawing).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Gis.Map.Project;

namespace Autodesk.Gis.Map
{
    public static class HostMapApplicationServices
    {
        private static readonly MapApplication application = new MapApplication();

        public static MapApplication Application { get { return application; } }
    }

    public delegate void ProjectOpenedEventHandler(object sender, ProjectOpenedEventArgs e);

    public sealed class ProjectOpenedEventArgs : EventArgs
    {
        internal ProjectOpenedEventArgs(ProjectModel project) { Project = project; }

        public ProjectModel Project { get; private set; }
    }

    public sealed class MapApplication
    {
        private readonly ConditionalWeakTable<Database, ProjectModel> projects = new ConditionalWeakTable<Database, ProjectModel>();

        internal MapApplication() { }

        /// <summary>Raised when a drawing's project is made, the first time it is asked for.</summary>
        public event ProjectOpenedEventHandler ProjectOpened;

        /// <summary>The project of the active drawing (null where the CAD program has no drawing open).</summary>
        public ProjectModel ActiveProject
        {
            get
            {
                DocumentCollection documents = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager;
                Document document = documents == null ? null : documents.MdiActiveDocument;
                return document == null ? null : GetProject(document.Database);
            }
        }

        /// <summary>The projects of the open drawings.</summary>
        public IEnumerable Projects
        {
            get
            {
                var list = new List<ProjectModel>();
                if (Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager != null)
                    foreach (Document document in Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager)
                        list.Add(GetProject(document.Database));
                return list;
            }
        }

        /// <summary>The project of a drawing (made when first asked for).</summary>
        internal ProjectModel GetProject(Database database)
        {
            ProjectModel project;
            if (projects.TryGetValue(database, out project))
                return project;
            project = new ProjectModel(database);
            projects.Add(database, project);
            if (ProjectOpened != null)
                ProjectOpened(this, new ProjectOpenedEventArgs(project));
            return project;
        }
    }
}

namespace Autodesk.Gis.Map.Project
{
    /// <summary>A drawing's map project.</summary>
    public sealed class ProjectModel
    {
        internal ProjectModel(Database database) { Database = database; }

        /// <summary>The drawing the project belongs to.</summary>
        public Database Database { get; private set; }

        private string projection = "";

        /// <summary>The code of the drawing's coordinate system ("" for none); a change raises EndCSChange.</summary>
        public string Projection
        {
            get { return projection; }
            set
            {
                string old = projection;
                projection = value ?? "";
                if (old != projection && EndCSChange != null)
                    EndCSChange(this, new CSChangeEventArgs(old, projection));
            }
        }

        public event CSChangeEventHandler EndCSChange;
    }

    public delegate void CSChangeEventHandler(object sender, CSChangeEventArgs e);

    public sealed class CSChangeEventArgs : EventArgs
    {
        internal CSChangeEventArgs(string oldCS, string newCS)
        {
            OldCS = oldCS;
            NewCS = newCS;
        }

        public string OldCS { get; private set; }
        public string NewCS { get; private set; }
    }
}

namespace Autodesk.Gis.Map
{
    /// <summary>An error of the map add-on's API, with its error code.</summary>
    public class MapException : Exception
    {
        public MapException(int errorCode) : base("Map error " + errorCode) { ErrorCode = errorCode; }

        public int ErrorCode { get; private set; }
    }
}
