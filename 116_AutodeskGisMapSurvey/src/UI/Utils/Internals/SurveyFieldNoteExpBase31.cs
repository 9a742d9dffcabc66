/*
 * Presents survey field-note entries as 31 separately named properties, Note1 through Note31, so a
 * property browser can list and edit each entry's note on its own row. The entries are held by the
 * base class and reached through its integer indexer. Every property follows one pattern: NoteN
 * fetches the entry at index N-1, then reads or writes that entry's Note, and does nothing further
 * when the indexer yields null. The class declares no fields of its own, so all state lives in the
 * base class and the entries it was given.
 */
using System.ComponentModel;
using Autodesk.Gis.Map.Survey.UI.Properties;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// The number of named slots is fixed at 31 whatever the length of the array. What happens for
    /// slots past the end of the array depends entirely on what the base indexer returns for them;
    /// each property here only guards against a null result. A new slot would need a Note32
    /// property with index 31 and PropertyOrder(31), following the same pattern.
    /// </summary>
    internal class SurveyFieldNoteExpBase31 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The array is passed straight to the base constructor, and the indexer used by every
        /// property below gets its entries from there. Nothing in this class stores the array
        /// itself.
        /// </summary>
        public SurveyFieldNoteExpBase31(SurveyFieldNoteExp[] fieldNotes) : base(fieldNotes) { }
        /// <summary>
        /// The same three attributes repeat on all 31 properties, and only the PropertyOrder value
        /// changes between them. Editor names StringCollectionEditor as the UITypeEditor used to
        /// edit each value. Every property passes the same "SurveyFieldNoteDesc" key, so the rows
        /// are told apart only by their names and their order.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        public SurveyProperty Note1
        {
            // Index 0 backs Note1, so the index is always one less than the number in the property
            // name and equal to its PropertyOrder value. A null entry makes the getter return
            // null, so an empty slot reads as null instead of raising a NullReferenceException.
            get { SurveyFieldNoteExp e = this[0]; if (e != null) return e.Note; return null; }
            // A write to a slot whose entry is null is dropped without error and no entry is
            // created. For example, if this[0] is null, setting Note1 and then reading it back
            // still gives null.
            set { SurveyFieldNoteExp e = this[0]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(1)]
        public SurveyProperty Note2
        {
            get { SurveyFieldNoteExp e = this[1]; if (e != null) return e.Note; return null; }
            // The setter fetches the entry again through this[1] instead of reusing the one the
            // getter saw, so each access acts on whatever the indexer returns at that moment.
            set { SurveyFieldNoteExp e = this[1]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        public SurveyProperty Note3
        {
            get { SurveyFieldNoteExp e = this[2]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[2]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get { SurveyFieldNoteExp e = this[3]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[3]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        public SurveyProperty Note5
        {
            get { SurveyFieldNoteExp e = this[4]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[4]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(5)]
        public SurveyProperty Note6
        {
            get { SurveyFieldNoteExp e = this[5]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[5]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get { SurveyFieldNoteExp e = this[6]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[6]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get { SurveyFieldNoteExp e = this[7]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[7]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get { SurveyFieldNoteExp e = this[8]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[8]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(9)]
        public SurveyProperty Note10
        {
            // Two-digit names are where the N-1 rule is easiest to slip on when editing by hand:
            // Note10 uses this[9] and PropertyOrder(9), not index 10. If the index and the order
            // drift apart, the grid order no longer matches the entry order.
            get { SurveyFieldNoteExp e = this[9]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[9]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        public SurveyProperty Note11
        {
            get { SurveyFieldNoteExp e = this[10]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[10]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(11)]
        public SurveyProperty Note12
        {
            get { SurveyFieldNoteExp e = this[11]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[11]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(12)]
        public SurveyProperty Note13
        {
            get { SurveyFieldNoteExp e = this[12]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[12]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(13)]
        public SurveyProperty Note14
        {
            get { SurveyFieldNoteExp e = this[13]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[13]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(14)]
        public SurveyProperty Note15
        {
            get { SurveyFieldNoteExp e = this[14]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[14]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(15)]
        public SurveyProperty Note16
        {
            // This getter reads only through this[15], so it observes the entry at index 15 and no
            // other slot.
            get { SurveyFieldNoteExp e = this[15]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[15]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(16)]
        public SurveyProperty Note17
        {
            get { SurveyFieldNoteExp e = this[16]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[16]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(17)]
        public SurveyProperty Note18
        {
            get { SurveyFieldNoteExp e = this[17]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[17]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(18)]
        public SurveyProperty Note19
        {
            get { SurveyFieldNoteExp e = this[18]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[18]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(19)]
        public SurveyProperty Note20
        {
            // Note20 follows the same rule: index 19, order 19, and null back when the indexer
            // yields null.
            get { SurveyFieldNoteExp e = this[19]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[19]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(20)]
        public SurveyProperty Note21
        {
            get { SurveyFieldNoteExp e = this[20]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[20]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(21)]
        public SurveyProperty Note22
        {
            get { SurveyFieldNoteExp e = this[21]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[21]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(22)]
        public SurveyProperty Note23
        {
            get { SurveyFieldNoteExp e = this[22]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[22]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(23)]
        public SurveyProperty Note24
        {
            get { SurveyFieldNoteExp e = this[23]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[23]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(24)]
        public SurveyProperty Note25
        {
            // The indexer is called once and its result kept in e, so the null check and the read
            // of Note act on the same entry even if the indexer would return something different
            // on a second call.
            get { SurveyFieldNoteExp e = this[24]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[24]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(25)]
        public SurveyProperty Note26
        {
            get { SurveyFieldNoteExp e = this[25]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[25]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(26)]
        public SurveyProperty Note27
        {
            get { SurveyFieldNoteExp e = this[26]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[26]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(27)]
        public SurveyProperty Note28
        {
            get { SurveyFieldNoteExp e = this[27]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[27]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(28)]
        public SurveyProperty Note29
        {
            get { SurveyFieldNoteExp e = this[28]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[28]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(29)]
        public SurveyProperty Note30
        {
            get { SurveyFieldNoteExp e = this[29]; if (e != null) return e.Note; return null; }
            set { SurveyFieldNoteExp e = this[29]; if (e != null) e.Note = value; }
        }

        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(30)]
        public SurveyProperty Note31
        {
            // Note31 is the last slot and uses index 30, the highest index any property here
            // requests. An entry at index 31 or above is never shown through these properties.
            get { SurveyFieldNoteExp e = this[30]; if (e != null) return e.Note; return null; }
            // As with every other setter, a null entry at index 30 turns this assignment into a
            // no-op, and no error tells the caller the value was discarded.
            set { SurveyFieldNoteExp e = this[30]; if (e != null) e.Note = value; }
        }
    }
}
