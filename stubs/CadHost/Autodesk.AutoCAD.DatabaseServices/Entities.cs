// Stand-in for the CAD program's entities the plug-ins create: block references, points and
// 3D solids (a solid keeps its primitive, boolean history and placement, no modelling kernel).
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>An insert of a block definition, placed by its block transform.</summary>
    [Serializable]
    public sealed partial class BlockReference : Entity
    {
        private Matrix3d blockTransform;

        public BlockReference(Point3d position, ObjectId blockTableRecord)
        {
            blockTransform = Matrix3d.Displacement(Point3d.Origin.GetVectorTo(position));
            BlockTableRecord = blockTableRecord;
        }

        public ObjectId BlockTableRecord { get; set; }

        public string Name
        {
            get { return ((SymbolTableRecord)BlockTableRecord.Database.Lookup(BlockTableRecord.Value)).Name; }
        }

        public Point3d Position
        {
            get { return Point3d.Origin.TransformBy(blockTransform); }
            set { blockTransform = Matrix3d.Displacement(Position.GetVectorTo(value)) * blockTransform; }
        }

        /// <summary>The block's Z axis. Setting it places the block in the plane of the new normal,
        /// its X axis given by the arbitrary axis rule.</summary>
        public Vector3d Normal
        {
            get { return Vector3d.ZAxis.TransformBy(blockTransform).GetNormal(); }
            set
            {
                Vector3d z = value.GetNormal();
                Vector3d x = z.GetPerpendicularVector();
                blockTransform = Matrix3d.FromAxes(Position, x, z.CrossProduct(x), z);
            }
        }

        public override void TransformBy(Matrix3d transform) { blockTransform = transform * blockTransform; }
    }

    [Serializable]
    public sealed partial class DBPoint : Entity
    {
        public DBPoint(Point3d position) { Position = position; }

        public Point3d Position { get; set; }
    }

    public enum BooleanOperationType { BoolUnite = 0, BoolSubtract = 2 }

    [Serializable]
    public sealed class Solid3d : Entity
    {
        private string primitive;
        private readonly List<KeyValuePair<BooleanOperationType, Solid3d>> operations = new List<KeyValuePair<BooleanOperationType, Solid3d>>();
        private Matrix3d transform = Matrix3d.Identity;

        public void CreateBox(double xLength, double yLength, double zLength)
        {
            primitive = string.Format("box {0} {1} {2}", xLength, yLength, zLength);
        }

        public void CreateSphere(double radius) { primitive = "sphere " + radius; }

        public void CreateFrustum(double height, double xRadius, double yRadius, double topXRadius)
        {
            primitive = string.Format("frustum {0} {1} {2} {3}", height, xRadius, yRadius, topXRadius);
        }

        /// <summary>Combines the other solid into this one; the other is left empty.</summary>
        public void BooleanOperation(BooleanOperationType operation, Solid3d solid)
        {
            Solid3d operand = new Solid3d { primitive = solid.primitive, transform = solid.transform };
            operand.operations.AddRange(solid.operations);
            operations.Add(new KeyValuePair<BooleanOperationType, Solid3d>(operation, operand));
            solid.primitive = null;
            solid.operations.Clear();
        }

        public override void TransformBy(Matrix3d transform) { this.transform = transform * this.transform; }
    }
}
