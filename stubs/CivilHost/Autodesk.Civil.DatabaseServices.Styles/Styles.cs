// Stand-in for the civil add-on's styles (Autodesk.Civil.DatabaseServices.Styles): named drawing
// objects found by kind; each new drawing has a "Standard" one of every kind the plug-ins use.
using System;
using System.Collections;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.Land.DatabaseServices.Styles;
using CivilHost;

namespace Autodesk.Civil.DatabaseServices.Styles
{
    [Serializable]
    public abstract class StyleBase : DBObject { }

    /// <summary>How one part of an object shows in one view.</summary>
    [Serializable]
    public sealed class DisplayStyle
    {
        public string Layer { get; set; } = "0";
    }

    [Serializable]
    public sealed class FeatureLineStyle : StyleBase
    {
        private readonly DisplayStyle plan = new DisplayStyle();

        public DisplayStyle GetFeatureLineDisplayStylePlan() { return plan; }
    }

    /// <summary>The styles of one kind in a drawing, in the order they were added.</summary>
    public class StyleCollectionBase : IEnumerable
    {
        private readonly Database database;
        private readonly Type kind;

        internal StyleCollectionBase(Database database, Type kind)
        {
            this.database = database;
            this.kind = kind;
        }

        private StyleBase[] Styles { get { return Objects.All<StyleBase>(database).Where(s => s.GetType() == kind).ToArray(); } }

        public int Count { get { return Styles.Length; } }

        public ObjectId this[int index] { get { return Styles[index].ObjectId; } }

        public ObjectId this[string name]
        {
            get
            {
                StyleBase style = Styles.FirstOrDefault(s => s.Name == name);
                if (style == null)
                    throw new ArgumentException("No style named " + name);
                return style.ObjectId;
            }
        }

        public ObjectId Add(string name)
        {
            StyleBase style = (StyleBase)Activator.CreateInstance(kind);
            style.Name = name;
            return database.AddObject(style);
        }

        public IEnumerator GetEnumerator() { return Styles.Select(s => s.ObjectId).GetEnumerator(); }
    }

    public sealed class FeatureLineStyleCollection : StyleCollectionBase
    {
        internal FeatureLineStyleCollection(Database database) : base(database, typeof(FeatureLineStyle)) { }
    }

    /// <summary>The style collections of a drawing.</summary>
    public sealed class StylesRoot
    {
        private readonly Database database;

        internal StylesRoot(Database database) { this.database = database; }

        public AlignmentStyleCollection AlignmentStyles { get { return new AlignmentStyleCollection(database); } }

        public ProfileStyleCollection ProfileStyles { get { return new ProfileStyleCollection(database); } }

        public FeatureLineStyleCollection FeatureLineStyles { get { return new FeatureLineStyleCollection(database); } }

        public LabelSetStylesRoot LabelSetStyles { get { return new LabelSetStylesRoot(database); } }

        /// <summary>Puts the "Standard" style of each kind into a new drawing.</summary>
        internal static void AddDefaults(Database database)
        {
            foreach (Type kind in new[] { typeof(AlignmentStyle), typeof(AlignmentLabelSetStyle), typeof(ProfileStyle), typeof(ProfileLabelSetStyle), typeof(FeatureLineStyle) })
            {
                StyleBase style = (StyleBase)Activator.CreateInstance(kind);
                style.Name = "Standard";
                database.AddObject(style);
            }
        }
    }
}
