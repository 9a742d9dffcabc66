// Stand-in for the CAD program's COM automation of a drawing (Autodesk.AutoCAD.Interop.Common
// QuadatorDatabase, its model space, layers and entities): each wraps a managed object of the
// stand-in database; changes apply at once, as COM calls do. An object's number is its handle.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.Interop.Common
{
    public class QuadatorDatabase
    {
        public QuadatorDatabase(Database database) { Database = database; }

        /// <summary>Used by add-on automation objects that are first created empty, then Init'ed.</summary>
        protected QuadatorDatabase() { }

        protected internal Database Database { get; protected set; }

        public QuadatorModelSpace ModelSpace { get { return new QuadatorModelSpace(this, SymbolUtilityServices.GetBlockModelSpaceId(Database)); } }

        public QuadatorLayers Layers { get { return new QuadatorLayers(Database); } }

        public object ObjectIdToObject(long objectID)
        {
            DBObject obj = Database.Lookup(objectID);
            if (obj == null || obj.IsErased)
                throw new Exception(ErrorStatus.NullObjectId);
            return Wrap(obj);
        }

        /// <summary>The automation object of a managed one; add-ons wrap their own objects.</summary>
        protected internal virtual object Wrap(DBObject obj)
        {
            if (obj is Polyline)
                return new QuadatorLWPolyline(obj.ObjectId);
            if (obj is Polyline3d)
                return new Quadator3DPolyline(obj.ObjectId);
            if (obj is Line)
                return new QuadatorLine(obj.ObjectId);
            // Circles and the other kinds of entity not matched above come back here as a plain
            // QuadatorEntity, unlike the CAD program's automation, which gives each kind its own
            // object type.
            if (obj is Entity)
                return new QuadatorEntity(obj.ObjectId);
            return new QuadatorObject(obj.ObjectId);
        }
    }

    public class QuadatorObject
    {
        protected internal QuadatorObject(ObjectId id) { Id = id; }

        internal ObjectId Id { get; private set; }

        protected internal DBObject Object
        {
            get
            {
                DBObject obj = Id.Database.Lookup(Id.Value);
                if (obj == null || obj.IsErased)
                    throw new Exception(ErrorStatus.WasErased);
                return obj;
            }
        }

        public long ObjectID { get { return Id.Value; } }

        public void Delete() { Object.Erase(true); }

        /// <summary>
        /// Update does nothing in this stub, unlike the CAD program's automation, where it redraws
        /// the object on screen.
        /// </summary>
        public void Update() { }
    }

    public partial class QuadatorEntity : QuadatorObject
    {
        protected internal QuadatorEntity(ObjectId id) : base(id) { }

        public string Layer
        {
            get { return ((Entity)Object).Layer; }
            set { ((Entity)Object).Layer = value; }
        }
    }

    public class QuadatorLine : QuadatorEntity
    {
        internal QuadatorLine(ObjectId id) : base(id) { }
    }

    /// <summary>A lightweight polyline; its coordinates are x,y pairs.</summary>
    public class QuadatorLWPolyline : QuadatorEntity
    {
        internal QuadatorLWPolyline(ObjectId id) : base(id) { }

        private Polyline Polyline { get { return (Polyline)Object; } }

        public double Area { get { return Polyline.Area; } }

        public double Elevation { get { return Polyline.Elevation; } }

        public object Coordinates
        {
            get
            {
                Polyline p = Polyline;
                double[] values = new double[p.NumberOfVertices * 2];
                for (int i = 0; i < p.NumberOfVertices; i++)
                {
                    values[2 * i] = p.GetPoint2dAt(i).X;
                    values[2 * i + 1] = p.GetPoint2dAt(i).Y;
                }
                return values;
            }
        }

        public void SetBulge(int index, double bulge) { Polyline.SetBulgeAt(index, bulge); }
    }

    /// <summary>A 3D polyline; its coordinates are x,y,z triples.</summary>
    public class Quadator3DPolyline : QuadatorEntity
    {
        internal Quadator3DPolyline(ObjectId id) : base(id) { }
    }

    /// <summary>The model space block: entities added here go straight into the drawing.</summary>
    public partial class QuadatorModelSpace : QuadatorObject, IEnumerable
    {
        private readonly QuadatorDatabase database;

        internal QuadatorModelSpace(QuadatorDatabase database, ObjectId id) : base(id) { this.database = database; }

        private object Add(Entity entity)
        {
            entity.SetDatabaseDefaults(Id.Database);
            ((BlockTableRecord)Object).AppendEntity(entity);
            return database.Wrap(entity);
        }

        public QuadatorLine AddLine(object startPoint, object endPoint)
        {
            return (QuadatorLine)Add(new Line(ToPoints(startPoint, 3)[0], ToPoints(endPoint, 3)[0]));
        }

        public QuadatorLWPolyline AddLightWeightPolyline(object verticesList)
        {
            Polyline polyline = new Polyline();
            foreach (Point3d p in ToPoints(verticesList, 2))
                polyline.AddVertexAt(polyline.NumberOfVertices, new Point2d(p.X, p.Y), 0, 0, 0);
            return (QuadatorLWPolyline)Add(polyline);
        }

        public Quadator3DPolyline Add3DPoly(object pointsArray)
        {
            return (Quadator3DPolyline)Add(new Polyline3d(Poly3dType.SimplePoly, new Point3dCollection(ToPoints(pointsArray, 3)), false));
        }

        private static Point3d[] ToPoints(object values, int dimension)
        {
            double[] array = ((IEnumerable)values).Cast<object>().Select(Convert.ToDouble).ToArray();
            Point3d[] points = new Point3d[array.Length / dimension];
            for (int i = 0; i < points.Length; i++)
                points[i] = new Point3d(array[i * dimension], array[i * dimension + 1], dimension == 3 ? array[i * dimension + 2] : 0);
            return points;
        }

        public IEnumerator GetEnumerator()
        {
            foreach (ObjectId id in (BlockTableRecord)Object)
                yield return database.Wrap(id.Database.Lookup(id.Value));
        }
    }

    public class QuadatorLayer : QuadatorObject
    {
        internal QuadatorLayer(ObjectId id) : base(id) { }

        public string Name { get { return ((LayerTableRecord)Object).Name; } }
    }

    /// <summary>The layers of a drawing, by index or by name.</summary>
    public class QuadatorLayers : IEnumerable
    {
        private readonly Database database;

        internal QuadatorLayers(Database database) { this.database = database; }

        private LayerTable Table { get { return (LayerTable)database.Lookup(Database.LayerTableHandle); } }

        public int Count { get { return Table.Cast<ObjectId>().Count(); } }

        public QuadatorLayer Item(object index)
        {
            if (index is string)
                return new QuadatorLayer(Table[(string)index]);
            return new QuadatorLayer(Table.Cast<ObjectId>().ElementAt(Convert.ToInt32(index)));
        }

        public QuadatorLayer Add(string name)
        {
            LayerTable table = Table;
            return new QuadatorLayer(table.Has(name) ? table[name] : table.Add(new LayerTableRecord { Name = name }));
        }

        public IEnumerator GetEnumerator()
        {
            foreach (ObjectId id in Table)
                yield return new QuadatorLayer(id);
        }
    }

    /// <summary>The program's options; the help file is looked for beside the host.</summary>
    public class QuadatorPreferences
    {
        private readonly QuadatorPreferencesFiles files = new QuadatorPreferencesFiles();

        public QuadatorPreferencesFiles Files { get { return files; } }
    }

    public class QuadatorPreferencesFiles
    {
        public string HelpFilePath { get; set; } = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Help", "help.chm");

        /// <summary>The enterprise customization file ("." when none is set).</summary>
        public string EnterpriseMenuFile { get; set; } = ".";

        /// <summary>The folder of the user's button images.</summary>
        public string CustomIconPath { get; set; } = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Icons");

        /// <summary>The main customization file (MENUNAME), support\quadator.cuix beside the host.</summary>
        public string MenuFile { get { return (string)ApplicationServices.Application.GetSystemVariable("MENUNAME"); } }
    }
}
