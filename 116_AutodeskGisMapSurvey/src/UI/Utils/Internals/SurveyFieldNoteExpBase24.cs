/*
 * Exposes up to twenty-four survey field notes as separate, individually editable properties over
 * one array of field-note objects handed to the base class. Each NoteN property reads and writes
 * the Note of the entry at position N−1 through the base indexer. The properties hold no state of
 * their own, so every change lands on the SurveyFieldNoteExp objects the base holds. A read
 * returns null and a write does nothing when the indexer yields null for a slot. The attributes on
 * each property give it an ordinal, a string-collection editor and a shared description key.
 */
namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    using Autodesk.Gis.Map.Survey.UI;
    using Autodesk.Gis.Map.Survey.UI.Resources;
    using Autodesk.Gis.Map.Survey.UI.Utils;
    using Autodesk.Gis.Map.Survey;
    using System.ComponentModel;
    using System.Drawing.Design;

    /// <summary>
    /// Adds no fields. All data stays behind the SurveyFieldNoteExpBase indexer, and each property
    /// below is a thin accessor fixed to one index from 0 through 23.
    /// </summary>
    internal class SurveyFieldNoteExpBase24 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The array goes straight to the base and is not checked here, so what the base indexer
        /// returns for each slot decides which of the twenty-four properties has a note behind it;
        /// NoteN maps to this[N−1], so Note24 maps to this[23].
        /// </summary>
        public SurveyFieldNoteExpBase24(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes) { }

        /// <summary>
        /// The same attribute set repeats on every property, and only the PropertyOrder value
        /// changes. It always equals the indexer position used in that property's accessors, so
        /// Note1 pairs order 0 with this[0]. Editor registers StringCollectionEditor as the
        /// UITypeEditor for the value, and every note shares the description key
        /// SurveyFieldNoteDesc.
        /// </summary>
        [PropertyOrder(0), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // Returns the Note of the entry at slot 0, or null when the indexer gives no entry
            // there.
            get
            {
                // Starts as null so the getter still has a defined result when the slot is empty.
                SurveyProperty sp1 = null;
                // Reads the slot once into a local so the null test and the Note read act on the
                // same object.
                SurveyFieldNoteExp sfne1 = this[0];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            // Writes through to the entry at slot 0. When that slot is null the value is dropped
            // without error, so the setter gives no sign of whether the write took effect.
            set
            {
                SurveyFieldNoteExp sfne1 = this[0];
                // Without this guard, assigning Note on a null entry would throw a
                // NullReferenceException.
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Second note: order 1 and slot 1, the same pattern as Note1 with every index shifted by
        /// one.
        /// </summary>
        [PropertyOrder(1), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty sp1 = null;
                // Index 1 is the second position behind the indexer; if the base has no entry
                // there, this getter returns null and the setter does nothing.
                SurveyFieldNoteExp sfne1 = this[1];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                // The setter must use the same index as its getter, or a value written here would
                // be read back from a different note.
                SurveyFieldNoteExp sfne1 = this[1];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Worked mapping for Note3: PropertyOrder 2, and both accessors use this[2], the third
        /// entry.
        /// </summary>
        [PropertyOrder(2), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[2];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[2];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note4 carries order 3 and reads and writes slot 3.
        /// </summary>
        [PropertyOrder(3), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty sp1 = null;
                // Null here means the fourth slot has no entry, and the getter then returns the
                // initial null.
                SurveyFieldNoteExp sfne1 = this[3];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[3];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note5 is bound to order 4 and slot 4; the property number is always one more than both
        /// values.
        /// </summary>
        [PropertyOrder(4), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[4];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[4];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note6 uses order 6−1 = 5 and this[5].
        /// </summary>
        [PropertyOrder(5), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[5];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[5];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note7 uses order 6 and this[6], the seventh entry.
        /// </summary>
        [PropertyOrder(6), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[6];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[6];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note8 binds order 7 to slot 7.
        /// </summary>
        [PropertyOrder(7), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[7];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[7];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note9 binds order 8 to slot 8.
        /// </summary>
        [PropertyOrder(8), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[8];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[8];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note10 is the first two-digit name, but its order and index are still 9, not 10.
        /// </summary>
        [PropertyOrder(9), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty sp1 = null;
                // Slot 9 is the tenth entry, so an array of nine notes or fewer leaves Note10 with
                // nothing to show once the indexer yields null here.
                SurveyFieldNoteExp sfne1 = this[9];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[9];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note11 pairs order 10 with this[10].
        /// </summary>
        [PropertyOrder(10), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[10];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[10];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note12 pairs order 11 with this[11].
        /// </summary>
        [PropertyOrder(11), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[11];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[11];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note13 pairs order 12 with this[12].
        /// </summary>
        [PropertyOrder(12), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[12];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[12];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note14 pairs order 13 with this[13].
        /// </summary>
        [PropertyOrder(13), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[13];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[13];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note15 pairs order 14 with this[14].
        /// </summary>
        [PropertyOrder(14), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[14];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[14];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note16 pairs order 15 with this[15].
        /// </summary>
        [PropertyOrder(15), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note16
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[15];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[15];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note17 pairs order 16 with this[16].
        /// </summary>
        [PropertyOrder(16), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[16];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[16];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note18 pairs order 17 with this[17].
        /// </summary>
        [PropertyOrder(17), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[17];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[17];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note19 pairs order 18 with this[18].
        /// </summary>
        [PropertyOrder(18), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[18];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[18];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note20 pairs order 19 with this[19], the twentieth entry.
        /// </summary>
        [PropertyOrder(19), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[19];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[19];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note21 pairs order 20 with this[20].
        /// </summary>
        [PropertyOrder(20), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[20];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[20];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note22 pairs order 21 with this[21].
        /// </summary>
        [PropertyOrder(21), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[21];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[21];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note23 pairs order 22 with this[22].
        /// </summary>
        [PropertyOrder(22), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            get
            {
                SurveyProperty sp1 = null;
                SurveyFieldNoteExp sfne1 = this[22];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                SurveyFieldNoteExp sfne1 = this[22];
                if (sfne1 != null)
                {
                    sfne1.Note = value;
                }
            }
        }
        /// <summary>
        /// Note24 is the last property, at order 23 and this[23]. No property here reads any index
        /// above 23, so entries past the twenty-fourth cannot be reached through this class.
        /// </summary>
        [PropertyOrder(23), Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get
            {
                SurveyProperty sp1 = null;
                // The highest index read in this class, so the base must offer at least
                // twenty-four slots for every NoteN property to have an entry.
                SurveyFieldNoteExp sfne1 = this[23];
                if (sfne1 != null)
                {
                    sp1 = sfne1.Note;
                }
                return sp1;
            }
            set
            {
                // As with every setter above, a null entry at slot 23 makes this assignment a
                // silent no-op.
                SurveyFieldNoteExp sfne1 = this[23];
                if (sfne1 != null)
                {
                    // Assigns the value to the entry's Note at slot 23, with no copy or check made
                    // here.
                    sfne1.Note = value;
                }
            }
        }
    }
}
