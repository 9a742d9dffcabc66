// Stand-in for the civil add-on's alignment and profile styles and label sets
// (Autodesk.Civil.Land.DatabaseServices.Styles).
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.DatabaseServices.Styles;

namespace Autodesk.Civil.Land.DatabaseServices.Styles
{
    /// <summary>
    /// These style classes carry only the name they get from StyleBase, while the add-on's
    /// alignment and profile styles also hold display settings.
    /// </summary>
    [Serializable]
    public sealed class AlignmentStyle : StyleBase { }

    [Serializable]
    public sealed class AlignmentLabelSetStyle : StyleBase { }

    [Serializable]
    public sealed class ProfileStyle : StyleBase { }

    [Serializable]
    public sealed class ProfileLabelSetStyle : StyleBase { }

    public sealed class AlignmentStyleCollection : StyleCollectionBase
    {
        internal AlignmentStyleCollection(Database database) : base(database, typeof(AlignmentStyle)) { }
    }

    public sealed class AlignmentLabelSetStyleCollection : StyleCollectionBase
    {
        internal AlignmentLabelSetStyleCollection(Database database) : base(database, typeof(AlignmentLabelSetStyle)) { }
    }

    public sealed class ProfileStyleCollection : StyleCollectionBase
    {
        internal ProfileStyleCollection(Database database) : base(database, typeof(ProfileStyle)) { }
    }

    public sealed class ProfileLabelSetStyleCollection : StyleCollectionBase
    {
        internal ProfileLabelSetStyleCollection(Database database) : base(database, typeof(ProfileLabelSetStyle)) { }
    }

    public sealed class LabelSetStylesRoot
    {
        private readonly Database database;

        internal LabelSetStylesRoot(Database database) { this.database = database; }

        public AlignmentLabelSetStyleCollection AlignmentLabelSetStyles { get { return new AlignmentLabelSetStyleCollection(database); } }

        public ProfileLabelSetStyleCollection ProfileLabelSetStyles { get { return new ProfileLabelSetStyleCollection(database); } }
    }
}
