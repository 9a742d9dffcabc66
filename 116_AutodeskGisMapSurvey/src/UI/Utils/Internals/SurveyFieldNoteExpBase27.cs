/*
 * Exposes up to 27 field-note entries as separate named properties, so a property grid can show
 * and edit each entry as its own row. The constructor hands the SurveyFieldNoteExp array to the
 * base class, and each NoteN property reaches its entry through the base indexer at position N
 * minus one, reading or writing that entry's Note. When the indexer yields null for a position,
 * the getter returns null and the setter drops the value. The only state is whatever the base
 * class holds for the array; the properties here keep nothing of their own and can be read or
 * written in any order.
 */
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// LayoutKind.Auto lets the runtime arrange fields in memory as it chooses; this class declares
    /// no fields of its own, and the CharSet setting only matters if an instance is marshalled to
    /// unmanaged code.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    class SurveyFieldNoteExpBase27 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The array goes straight to the base constructor; this class neither copies nor checks
        /// it, so what each indexer position returns depends entirely on how the base stores and
        /// indexes it.
        /// </summary>
        public SurveyFieldNoteExpBase27(SurveyFieldNoteExp[] a) : base(a) { }

        /// <summary>
        /// PropertyOrder values run from 0 for Note1 to 26 for Note27, always one less than the
        /// number in the name and equal to the indexer position that property's accessors use, so
        /// row order in the grid follows array order. The three attributes appear in differing
        /// orders across the properties, which has no effect, since the order of attributes on a
        /// member carries no meaning.
        /// </summary>
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // The indexer result is stored in a local once and then tested, so this[0] is
            // evaluated a single time per read; a null entry yields a null SurveyProperty instead
            // of a NullReferenceException on the Note access.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[0]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            // Setting Note1 while this[0] is null does nothing and raises nothing, so a caller
            // cannot tell from the setter alone whether the value was stored.
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[0]) != null) oFieldNoteExp.Note = value; }
        }

        /// <summary>
        /// EditorAttribute registers StringCollectionEditor as the UITypeEditor for this value, so
        /// the grid uses that editor type when the user edits the row; all 27 properties name the
        /// same editor.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            // Same pattern shifted one position: for a two-element array, Note2 returns the Note
            // of the second element while Note1 returns the Note of the first.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[1]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[1]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        public SurveyProperty Note3
        {
            // These accessors guard only the null case; what this[2] does when the array holds
            // fewer than three entries is decided by the base indexer.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[2]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[2]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            // Every property passes the same description key, SurveyFieldNoteDesc, so all rows
            // share one description and differ in the grid only by name and order.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[3]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[3]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[4]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[4]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            // The mapping rule is index equals N minus 1; for example Note6 uses this[5], and the
            // same offset holds for every property down to Note27 using this[26].
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[5]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[5]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[6]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[6]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[7]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[7]) != null) oFieldNoteExp.Note = value; }
        }

        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[8]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[8]) != null) oFieldNoteExp.Note = value; }
        }

        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            // Note10 is the first property whose index has fewer digits than its name number (9
            // versus 10), a spot where the off-by-one mapping is easy to get wrong when editing.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[9]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[9]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[10]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[10]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(11)]
        public SurveyProperty Note12
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[11]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[11]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[12]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[12]) != null) oFieldNoteExp.Note = value; }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(13)]
        public SurveyProperty Note14
        {
            // The getter performs two lookups in sequence, this[13] and then its Note, and returns
            // the Note result unchanged, including null if Note itself is null.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[13]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[13]) != null) oFieldNoteExp.Note = value; }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(14)]
        public SurveyProperty Note15
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[14]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[14]) != null) oFieldNoteExp.Note = value; }
        }

        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note16
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[15]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[15]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[16]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[16]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[17]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            // The setter passes the value, null included, straight to the element's Note setter;
            // any validation happens there, not in this class.
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[17]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(18)]
        public SurveyProperty Note19
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[18]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[18]) != null) oFieldNoteExp.Note = value; }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(19)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note20
        {
            // Note20 reads position 19, matching PropertyOrder(19) above it; keeping these two
            // numbers equal keeps grid order aligned with array order.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[19]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[19]) != null) oFieldNoteExp.Note = value; }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(20)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note21
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[20]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[20]) != null) oFieldNoteExp.Note = value; }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(21)]
        public SurveyProperty Note22
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[21]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[21]) != null) oFieldNoteExp.Note = value; }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(22)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note23
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[22]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[22]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            // Because each property indexes freshly on every access, replacing an element in the
            // base array is seen on the next read without rebuilding this object, provided the
            // base indexer reads from that same array.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[23]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[23]) != null) oFieldNoteExp.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note25
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[24]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[24]) != null) oFieldNoteExp.Note = value; }
        }

        [PropertyOrder(25)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note26
        {
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[25]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[25]) != null) oFieldNoteExp.Note = value; }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(26)]
        public SurveyProperty Note27
        {
            // Note27 is the last property and uses position 26, so at most 27 entries are
            // reachable by name; elements from position 27 onward have no property here. Adding
            // one more row means a Note28 with PropertyOrder(27) and this[27] in both accessors.
            get { SurveyFieldNoteExp oFieldNoteExp; SurveyProperty oProp = null; if ((oFieldNoteExp = this[26]) != null) oProp = oFieldNoteExp.Note; return oProp; }
            // As in every setter here, a null entry at this[26] makes the assignment a silent
            // no-op.
            set { SurveyFieldNoteExp oFieldNoteExp; if ((oFieldNoteExp = this[26]) != null) oFieldNoteExp.Note = value; }
        }
    }
}
