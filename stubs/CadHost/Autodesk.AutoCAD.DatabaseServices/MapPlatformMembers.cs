// Stand-in for the CAD program: the members the map add-on's platform layer calls (multiline text,
// subentity paths, the native-pointer views of ids and drawings).
using System;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum AttachmentPoint
    {
        TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6,
        BottomLeft = 7, BottomCenter = 8, BottomRight = 9, BaseLeft = 10, BaseCenter = 11, BaseRight = 12,
        BaseAlign = 13, BottomAlign = 14, MiddleAlign = 15, TopAlign = 16, BaseFit = 17, BottomFit = 18,
        MiddleFit = 19, TopFit = 20, BaseMid = 21, BottomMid = 22, MiddleMid = 23, TopMid = 24
    }

    [Serializable]
    public partial class MText : Entity
    {
        public string Contents { get; set; } = string.Empty;
        public double TextHeight { get; set; }
        public double Rotation { get; set; }
        public Point3d Location { get; set; }
        public AttachmentPoint Attachment { get; set; } = AttachmentPoint.TopLeft;
    }

    public partial struct SubentityId
    {
        /// <summary>Entities are picked whole: the subentity index is always zero.</summary>
        public IntPtr IndexPtr { get { return IntPtr.Zero; } }
    }

    public partial struct FullSubentityPath
    {
        public SubentityId SubentId { get { return new SubentityId(); } }
    }

    public partial struct ObjectId
    {
        /// <summary>The id whose native pointer (here: its handle, as OldIdPtr gives it) is given, in
        /// the working drawing.</summary>
        public ObjectId(IntPtr oldIdPtr) : this(HostApplicationServices.WorkingDatabase, oldIdPtr.ToInt64()) { }
    }

    public sealed partial class Database
    {
        private GCHandle unmanaged;

        /// <summary>A pointer standing for the drawing, as the native side knows it.</summary>
        public IntPtr UnmanagedObject
        {
            get
            {
                if (!unmanaged.IsAllocated)
                    unmanaged = GCHandle.Alloc(this, GCHandleType.Weak);
                return GCHandle.ToIntPtr(unmanaged);
            }
        }
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    using Autodesk.AutoCAD.DatabaseServices;

    /// <summary>A picked part of an entity; the console host picks entities whole.</summary>
    public sealed class SelectedSubObject
    {
        public SelectedSubObject(FullSubentityPath path) { FullSubentityPath = path; }
        public FullSubentityPath FullSubentityPath { get; private set; }
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    using System.Collections.Generic;
    using Autodesk.AutoCAD.DatabaseServices;

    /// <summary>Hands selection sets to native code as an ads_name (two pointers): the host numbers
    /// each set it hands out and writes the number into the name's first part.</summary>
    public static class Marshaler
    {
        private static readonly List<SelectionSet> handedOut = new List<SelectionSet>();

        public static void SelectionSetToAdsName(SelectionSet selectionSet, IntPtr adsName)
        {
            lock (handedOut)
            {
                handedOut.Add(selectionSet);
                Marshal.WriteIntPtr(adsName, new IntPtr(handedOut.Count));
                Marshal.WriteIntPtr(adsName, IntPtr.Size, IntPtr.Zero);
            }
        }

        /// <summary>The set the name's number stands for; a name the host never handed out gives an
        /// empty set.</summary>
        public static SelectionSet AdsNameToSelectionSet(IntPtr adsName)
        {
            long number = Marshal.ReadIntPtr(adsName).ToInt64();
            lock (handedOut)
                return number > 0 && number <= handedOut.Count ? handedOut[(int)number - 1] : new SelectionSet(new ObjectId[0]);
        }
    }
}
