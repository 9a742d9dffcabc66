// Stand-in for the CAD program's drawing overrules (Autodesk.AutoCAD.Runtime.Overrule,
// GraphicsInterface.DrawableOverrule) and the world and viewport draw contexts handed to them. The
// console host draws nothing on screen: overrules are registered per class and kept, and the
// global switch is kept; no drawing calls them.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.GraphicsInterface
{
    /// <summary>Changes how objects of a class draw themselves.</summary>
    public abstract class DrawableOverrule : Overrule
    {
        /// <summary>The object's own world drawing; true where it needs no viewport drawing.</summary>
        public virtual bool WorldDraw(Drawable drawable, WorldDraw wd) { return false; }

        /// <summary>The object's own drawing in one viewport.</summary>
        public virtual void ViewportDraw(Drawable drawable, ViewportDraw vd) { }
    }

    /// <summary>What an object draws for all viewports.</summary>
    public abstract class WorldDraw
    {
    }

    /// <summary>What an object draws in one viewport: the viewport's entity.</summary>
    public abstract class ViewportDraw
    {
        public abstract ObjectId ViewportObjectId { get; }
    }
}

namespace Autodesk.AutoCAD.Runtime
{
    using Autodesk.AutoCAD.DatabaseServices;

    /// <summary>An overrule registered for a class; the global switch turns all of them on or off.</summary>
    public abstract class Overrule : RXObject
    {
        private static readonly Dictionary<RXClass, List<Overrule>> registered = new Dictionary<RXClass, List<Overrule>>();

        public static bool Overruling { get; set; }

        public static void AddOverrule(RXClass targetClass, Overrule overrule, bool addAtLast)
        {
            List<Overrule> list;
            if (!registered.TryGetValue(targetClass, out list))
                registered[targetClass] = list = new List<Overrule>();
            if (list.Contains(overrule))
                throw new Exception(ErrorStatus.DuplicateRecordName);
            if (addAtLast)
                list.Add(overrule);
            else
                list.Insert(0, overrule);
        }

        private bool customFilter;
        private string xDataFilter;

        /// <summary>From now on the overrule applies only to objects with extended data of the application.</summary>
        public void SetXDataFilter(string registeredApplicationName) { xDataFilter = registeredApplicationName; }

        /// <summary>From now on IsApplicable decides for each object.</summary>
        public void SetCustomFilter() { customFilter = true; }

        private bool Applies(RXObject overruledSubject)
        {
            DBObject obj = overruledSubject as DBObject;
            if (null != xDataFilter && (null == obj || null == obj.GetXDataForApplication(xDataFilter)))
                return false;
            return !customFilter || IsApplicable(overruledSubject);
        }

        /// <summary>Whether the overrule applies to the object (asked once a custom filter is set).</summary>
        public virtual bool IsApplicable(RXObject overruledSubject) { return true; }
    }
}
