// Stand-in for the CAD program's graphics interface (Autodesk.AutoCAD.GraphicsInterface): the
// drawable base of database objects and the transient manager that shows temporary graphics
// (kept as a list: the console host has no screen).
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.GraphicsInterface
{
    [Serializable]
    public abstract partial class Drawable : RXObject, IDisposable
    {
        public void Dispose() { }
    }

    public enum TransientDrawingMode { DirectShortTerm = 0, DirectTopmost = 2 }

    public sealed class TransientManager
    {
        private static readonly TransientManager current = new TransientManager();
        private readonly List<Drawable> shown = new List<Drawable>();

        public static TransientManager CurrentTransientManager { get { return current; } }

        public bool AddTransient(Drawable drawable, TransientDrawingMode mode, int subDrawingMode, IntegerCollection viewportNumbers)
        {
            if (!shown.Contains(drawable))
                shown.Add(drawable);
            return true;
        }

        public bool EraseTransient(Drawable drawable, IntegerCollection viewportNumbers) { return shown.Remove(drawable); }

        public void UpdateTransient(Drawable drawable, IntegerCollection viewportNumbers) { }
    }
}
