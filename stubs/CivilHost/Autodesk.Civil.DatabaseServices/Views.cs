// Stand-in for the civil add-on's views, labels, mass haul and plan production objects
// (Autodesk.Civil.DatabaseServices): objects that show other objects, each naming what it shows.
using System;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Civil.DatabaseServices
{
    /// <summary>A view of objects in a grid (profile, section and mass haul views).</summary>
    [Serializable]
    public abstract class Graph : Entity { }

    [Serializable]
    public sealed class ProfileView : Graph { }

    [Serializable]
    public sealed class SectionView : Graph
    {
        public ObjectId ParentEntityId { get; set; }
    }

    [Serializable]
    public sealed class MassHaulView : Graph
    {
        public ObjectId MassHaulLineId { get; set; }
    }

    [Serializable]
    public sealed class MassHaulLine : Entity { }

    [Serializable]
    public abstract class LabelBase : Entity
    {
        public ObjectId FeatureId { get; set; }
    }

    [Serializable]
    public class LabelGroup : LabelBase { }

    /// <summary>A single label; its class passes the label group class test, as in the add-on.</summary>
    [Serializable]
    public class Label : LabelGroup { }

    [Serializable]
    public sealed class ViewFrameGroup : Entity { }

    [Serializable]
    public sealed class ViewFrame : Entity
    {
        public ObjectId GroupId { get; set; }
    }

    [Serializable]
    public sealed class MatchLine : Entity
    {
        public ObjectId GroupId { get; set; }
    }

    /// <summary>Whether an object is a projection of another object into a profile or section view.</summary>
    public static class ProjectionUtil
    {
        public static bool IsProfileProjectionObject(ObjectId objectId, IntPtr graphicsSystemMarker) { return IsProjected<ProfileView>(objectId); }

        public static bool IsSectionProjectionObject(ObjectId objectId, IntPtr graphicsSystemMarker) { return IsProjected<SectionView>(objectId); }

        private static bool IsProjected<T>(ObjectId objectId) where T : Graph
        {
            Entity entity = objectId.Database.Lookup(objectId.OldId) as Entity;
            return entity != null && !entity.ProjectionViewId.IsNull && objectId.Database.Lookup(entity.ProjectionViewId.OldId) is T;
        }
    }
}
