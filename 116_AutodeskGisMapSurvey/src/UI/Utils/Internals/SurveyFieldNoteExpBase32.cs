/*
 * Exposes up to 32 survey field notes as separately named properties for a designer-style property
 * editor. Each property NoteN reads or writes the Note of the element at index N-1, through the
 * indexer that SurveyFieldNoteExpBase provides. The notes array is handed to the base constructor,
 * and every later access goes through that indexer. No property keeps a copy of a note: each get
 * or set looks the element up again. The attributes on each property choose its editor, its
 * display position and its description key.
 */
using System.ComponentModel;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// LayoutKind.Auto lets the runtime choose the field layout of instances, and CharSet.Auto
    /// picks the platform default for string marshalling; neither changes how the properties
    /// behave.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    class SurveyFieldNoteExpBase32 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the caller's array straight to the base class, which serves every this[i] lookup
        /// below. The class's own properties are only views into what the base holds.
        /// </summary>
        public SurveyFieldNoteExpBase32(SurveyFieldNoteExp[] notes)
            : base(notes)
        {
        }

        /// <summary>
        /// EditorAttribute tells a property grid to open StringCollectionEditor, a UITypeEditor,
        /// when this value is edited. PropertyOrder(0) places Note1 first. All 32 properties share
        /// the single description key "SurveyFieldNoteDesc", so each row shows the same description
        /// text.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(0), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // Reads this[0] once into tmp so the indexer runs only once per access. When no
            // element exists for the slot, the getter returns null instead of throwing a
            // NullReferenceException, and the grid shows an empty value.
            get { SurveyFieldNoteExp tmp = this[0]; return tmp != null ? tmp.Note : null;  }
            // Changes the Note on the existing element instead of replacing the element, so any
            // other holder of that same SurveyFieldNoteExp object sees the new value. When the
            // slot has no element, the assignment is silently dropped and a later get still
            // returns null.
            set { SurveyFieldNoteExp tmp = this[0]; if (tmp != null) { tmp.Note = value; } }
        }


        /// <summary>
        /// The pattern repeats with an offset of one between name and index: Note2 uses index 1 and
        /// order 1. Copying a block means changing the name, the PropertyOrder value and both
        /// indexer arguments together.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(1), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            // Same null guard as Note1: a missing element at index 1 reads back as null.
            get { SurveyFieldNoteExp tmp = this[1]; return tmp != null ? tmp.Note : null; }
            // The setter looks up index 1 on its own instead of caching the element, so it writes
            // to whatever the base holds at the time of the assignment.
            set { SurveyFieldNoteExp tmp = this[1]; if (tmp != null) { tmp.Note = value; } }
        }


        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(2), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get { SurveyFieldNoteExp tmp = this[2]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[2]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(3), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            get { SurveyFieldNoteExp tmp = this[3]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[3]; if (tmp != null) { tmp.Note = value; } }
        }

        /// <summary>
        /// Note5 maps to index 4 and order 4. Subtract one from the number in the name to get the
        /// index.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(4), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get { SurveyFieldNoteExp tmp = this[4]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[4]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            get { SurveyFieldNoteExp tmp = this[5]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[5]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(6), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get { SurveyFieldNoteExp tmp = this[6]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[6]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            get { SurveyFieldNoteExp tmp = this[7]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[7]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get { SurveyFieldNoteExp tmp = this[8]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[8]; if (tmp != null) { tmp.Note = value; } }
        }

        /// <summary>
        /// Worked example of the mapping: the name Note10 gives index 10 - 1 = 9, and both the
        /// indexer arguments and PropertyOrder(9) use that same 9.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(9), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            // If the getter and setter pointed at different indexes, edits would go into one note
            // while a different note was displayed, so both use this[9].
            get { SurveyFieldNoteExp tmp = this[9]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[9]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(10), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get { SurveyFieldNoteExp tmp = this[10]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[10]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(11), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get { SurveyFieldNoteExp tmp = this[11]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[11]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(12), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get { SurveyFieldNoteExp tmp = this[12]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[12]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(13), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            get { SurveyFieldNoteExp tmp = this[13]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[13]; if (tmp != null) { tmp.Note = value; } }
        }

        /// <summary>
        /// PropertyOrder values rise from 0 to 31 in step with the numbers in the names. A plain
        /// text sort of the names would put Note10 through Note19 between Note1 and Note2.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(14), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            // Reads index 14. Values come back as SurveyProperty objects straight from the
            // element, not copies made here.
            get { SurveyFieldNoteExp tmp = this[14]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[14]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(15), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note16
        {
            get { SurveyFieldNoteExp tmp = this[15]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[15]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(16), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get { SurveyFieldNoteExp tmp = this[16]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[16]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(17), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get { SurveyFieldNoteExp tmp = this[17]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[17]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(18), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19
        {
            get { SurveyFieldNoteExp tmp = this[18]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[18]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(19), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            // Note20 maps to index 19. Like every other slot, it gives null on read and ignores
            // writes when its element is missing.
            get { SurveyFieldNoteExp tmp = this[19]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[19]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(20), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get { SurveyFieldNoteExp tmp = this[20]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[20]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(21), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get { SurveyFieldNoteExp tmp = this[21]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[21]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(22), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            get { SurveyFieldNoteExp tmp = this[22]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[22]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(23), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get { SurveyFieldNoteExp tmp = this[23]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[23]; if (tmp != null) { tmp.Note = value; } }
        }

        /// <summary>
        /// Note25 uses index 24 and order 24, keeping the one-less-than-name rule.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(24), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note25
        {
            get { SurveyFieldNoteExp tmp = this[24]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[24]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(25), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26
        {
            get { SurveyFieldNoteExp tmp = this[25]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[25]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(26), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note27
        {
            get { SurveyFieldNoteExp tmp = this[26]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[26]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(27), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28
        {
            get { SurveyFieldNoteExp tmp = this[27]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[27]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(28), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note29
        {
            // Note29 reads index 28 with the same single lookup and null check.
            get { SurveyFieldNoteExp tmp = this[28]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[28]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(29), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note30
        {
            get { SurveyFieldNoteExp tmp = this[29]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[29]; if (tmp != null) { tmp.Note = value; } }
        }

        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(30), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note31
        {
            get { SurveyFieldNoteExp tmp = this[30]; return tmp != null ? tmp.Note : null; }
            set { SurveyFieldNoteExp tmp = this[30]; if (tmp != null) { tmp.Note = value; } }
        }

        /// <summary>
        /// Note32 is the last property, at index 31 and order 31. The properties cover only indexes
        /// 0 through 31, so any elements the base holds past index 31 cannot be reached through
        /// them.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(31), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note32
        {
            // The getter and setter both use index 31, the highest slot.
            get { SurveyFieldNoteExp tmp = this[31]; return tmp != null ? tmp.Note : null; }
            // As with every setter here, a null element at index 31 leaves the assignment without
            // effect.
            set { SurveyFieldNoteExp tmp = this[31]; if (tmp != null) { tmp.Note = value; } }
        }
    }
}
