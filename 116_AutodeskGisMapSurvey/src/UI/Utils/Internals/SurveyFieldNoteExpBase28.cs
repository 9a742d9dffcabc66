using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Resources;
#if INTERNAL_TESTS
using System.Runtime.CompilerServices;
#endif
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Utilities;


namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
#pragma warning disable 1591
    internal class SurveyFieldNoteExpBase28 : SurveyFieldNoteExpBase
    {
        public SurveyFieldNoteExpBase28(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        {
        }
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(0)] // Order of property display
        public SurveyProperty Note1 { get { SurveyFieldNoteExp o = this[0]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[0]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(1)] // Order of property display
        public SurveyProperty Note2 { get { SurveyFieldNoteExp o = this[1]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[1]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(2)] // Order of property display
        public SurveyProperty Note3 { get { SurveyFieldNoteExp o = this[2]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[2]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(3)] // Order of property display
        public SurveyProperty Note4 { get { SurveyFieldNoteExp o = this[3]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[3]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(4)] // Order of property display
        public SurveyProperty Note5 { get { SurveyFieldNoteExp o = this[4]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[4]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(5)] // Order of property display
        public SurveyProperty Note6 { get { SurveyFieldNoteExp o = this[5]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[5]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(6)] // Order of property display
        public SurveyProperty Note7 { get { SurveyFieldNoteExp o = this[6]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[6]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(7)] // Order of property display
        public SurveyProperty Note8 { get { SurveyFieldNoteExp o = this[7]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[7]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(8)] // Order of property display
        public SurveyProperty Note9 { get { SurveyFieldNoteExp o = this[8]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[8]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(9)] // Order of property display
        public SurveyProperty Note10 { get { SurveyFieldNoteExp o = this[9]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[9]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(10)] // Order of property display
        public SurveyProperty Note11 { get { SurveyFieldNoteExp o = this[10]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[10]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(11)] // Order of property display
        public SurveyProperty Note12 { get { SurveyFieldNoteExp o = this[11]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[11]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(12)] // Order of property display
        public SurveyProperty Note13 { get { SurveyFieldNoteExp o = this[12]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[12]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(13)] // Order of property display
        public SurveyProperty Note14 { get { SurveyFieldNoteExp o = this[13]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[13]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(14)] // Order of property display
        public SurveyProperty Note15 { get { SurveyFieldNoteExp o = this[14]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[14]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(15)] // Order of property display
        public SurveyProperty Note16 { get { SurveyFieldNoteExp o = this[15]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[15]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(16)] // Order of property display
        public SurveyProperty Note17 { get { SurveyFieldNoteExp o = this[16]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[16]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(17)] // Order of property display
        public SurveyProperty Note18 { get { SurveyFieldNoteExp o = this[17]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[17]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(18)] // Order of property display
        public SurveyProperty Note19 { get { SurveyFieldNoteExp o = this[18]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[18]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(19)] // Order of property display
        public SurveyProperty Note20 { get { SurveyFieldNoteExp o = this[19]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[19]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(20)] // Order of property display
        public SurveyProperty Note21 { get { SurveyFieldNoteExp o = this[20]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[20]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(21)] // Order of property display
        public SurveyProperty Note22 { get { SurveyFieldNoteExp o = this[21]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[21]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(22)] // Order of property display
        public SurveyProperty Note23 { get { SurveyFieldNoteExp o = this[22]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[22]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(23)] // Order of property display
        public SurveyProperty Note24 { get { SurveyFieldNoteExp o = this[23]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[23]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(24)] // Order of property display
        public SurveyProperty Note25 { get { SurveyFieldNoteExp o = this[24]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[24]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(25)] // Order of property display
        public SurveyProperty Note26 { get { SurveyFieldNoteExp o = this[25]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[25]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(26)] // Order of property display
        public SurveyProperty Note27 { get { SurveyFieldNoteExp o = this[26]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[26]; if (o != null) { o.Note = value; } } }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(27)] // Order of property display
        public SurveyProperty Note28 { get { SurveyFieldNoteExp o = this[27]; return (o == null) ? null : o.Note; } set { SurveyFieldNoteExp o = this[27]; if (o != null) { o.Note = value; } } }

    }
}
