/*
 * Exposes up to twenty-two notes as separately named properties over an array of
 * SurveyFieldNoteExp items. The constructor hands the array to the base class, and each NoteN
 * property reaches its item through the inherited indexer at position N-1, reading or writing that
 * item's Note. When the indexer returns null for a position, the getter yields null and the setter
 * drops the assigned value without error. The attributes on each property describe it to a
 * designer host, such as a PropertyGrid: its order, its editor and its description key. The class
 * holds no state of its own beyond what the base class keeps.
 */
using System.ComponentModel;
using System.Drawing.Design;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Declares no fields, so all storage and lookup come from SurveyFieldNoteExpBase; the 22 in
    /// the name matches the count of NoteN properties below.
    /// </summary>
    internal class SurveyFieldNoteExpBase22 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array straight to the base constructor without checking it, so how a null or
        /// short array is handled depends entirely on the base class.
        /// </summary>
        public SurveyFieldNoteExpBase22(SurveyFieldNoteExp[] a)
            : base(a)
        {
        }

        #region note

        /// <summary>
        /// Note1 binds to index 0 and PropertyOrder(0), and every later property keeps the same
        /// offset: NoteN reads this[N-1] and carries PropertyOrder(N-1), so Note10 uses index 9.
        /// Keep the index and the order value in step when adding or renumbering slots.
        /// </summary>
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            get
            {
                // Looks the item up through the inherited indexer on every read rather than
                // caching it, so a change in what the base returns for position 0 shows on the
                // next read.
                SurveyFieldNoteExp r = this[0];
                // ret starts as null, so a missing item at this position reads as null instead of
                // throwing a NullReferenceException on r.Note.
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                // The setter repeats the lookup on its own, because the getter and setter run
                // independently and share no local result.
                SurveyFieldNoteExp r = this[0];
                // With no item at index 0 the assignment is silently discarded, and a later read
                // of Note1 still returns null.
                if (r != null)
                {
                    // A null value is passed through unchanged; nothing in this setter rejects it.
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note2
        /// <summary>
        /// The attributes are listed in a different sequence than on Note1, which has no effect in
        /// C#; Note2 maps to this[1] and PropertyOrder(1).
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(1)]
        public SurveyProperty Note2
        {
            get
            {
                SurveyFieldNoteExp r = this[1];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[1];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note3
        /// <summary>
        /// Index 2 and PropertyOrder(2); reads and writes follow the same null-guarded pattern as
        /// Note1.
        /// </summary>
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get
            {
                SurveyFieldNoteExp r = this[2];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[2];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note4
        /// <summary>
        /// Index 3. Like every NoteN, it uses the description key SurveyFieldNoteDesc, so all
        /// twenty-two properties share one description.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get
            {
                SurveyFieldNoteExp r = this[3];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[3];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note5
        /// <summary>
        /// Index 4 and order 4; the getter and setter each resolve this[4] separately, so a null at
        /// that position makes the property read null and ignore writes.
        /// </summary>
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get
            {
                SurveyFieldNoteExp r = this[4];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[4];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note6
        /// <summary>
        /// Index 5. The Editor attribute names StringCollectionEditor as the UITypeEditor for this
        /// value, the same as for every other slot.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(5)]
        public SurveyProperty Note6
        {
            get
            {
                SurveyFieldNoteExp r = this[5];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[5];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note7
        /// <summary>
        /// Index 6 with PropertyOrder(6); the attributes appear in the same sequence as on Note1
        /// and Note5, which is only a layout difference.
        /// </summary>
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get
            {
                SurveyFieldNoteExp r = this[6];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[6];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note8
        /// <summary>
        /// Index 7; the order value 7 is one less than the number in the name, the same offset used
        /// throughout.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get
            {
                SurveyFieldNoteExp r = this[7];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[7];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note9
        /// <summary>
        /// Index 8. The getter and setter write the position as a literal, so moving this block
        /// elsewhere in the class does not change which item it edits.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get
            {
                SurveyFieldNoteExp r = this[8];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[8];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note10
        /// <summary>
        /// Index 9 and order 9; if this[9] is null, a read returns null and an assignment leaves
        /// nothing changed.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(9)]
        public SurveyProperty Note10
        {
            get
            {
                SurveyFieldNoteExp r = this[9];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[9];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note11
        /// <summary>
        /// Index 10 and PropertyOrder(10); the two-digit name still follows the N-1 rule.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(10)]
        public SurveyProperty Note11
        {
            get
            {
                SurveyFieldNoteExp r = this[10];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[10];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note12
        /// <summary>
        /// Index 11; order 11 places it directly after Note11 when a host sorts by PropertyOrder.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(11)]
        public SurveyProperty Note12
        {
            get
            {
                SurveyFieldNoteExp r = this[11];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[11];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note13
        /// <summary>
        /// Index 12. As with every slot, a write changes only the Note of the item at that position
        /// and no other member of the item.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(12)]
        public SurveyProperty Note13
        {
            get
            {
                SurveyFieldNoteExp r = this[12];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[12];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note14
        /// <summary>
        /// Index 13 and order 13, keeping the position and order values equal.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(13)]
        public SurveyProperty Note14
        {
            get
            {
                SurveyFieldNoteExp r = this[13];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[13];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note15
        /// <summary>
        /// Index 14; a missing item here affects only Note15, since each property resolves its own
        /// position.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(14)]
        public SurveyProperty Note15
        {
            get
            {
                SurveyFieldNoteExp r = this[14];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[14];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note16
        /// <summary>
        /// Index 15 and PropertyOrder(15).
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(15)]
        public SurveyProperty Note16
        {
            get
            {
                SurveyFieldNoteExp r = this[15];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[15];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note17
        /// <summary>
        /// Index 16 with PropertyOrder(16); the attributes follow the same sequence as on Note1.
        /// </summary>
        [PropertyOrder(16)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get
            {
                SurveyFieldNoteExp r = this[16];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[16];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note18
        /// <summary>
        /// Index 17; the setter's null check on the item is the only guard, so the value itself is
        /// stored as given.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(17)]
        public SurveyProperty Note18
        {
            get
            {
                SurveyFieldNoteExp r = this[17];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[17];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note19
        /// <summary>
        /// Index 18 and order 18.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(18)]
        public SurveyProperty Note19
        {
            get
            {
                SurveyFieldNoteExp r = this[18];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[18];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note20
        /// <summary>
        /// Index 19; a read returns the SurveyProperty held in that item's Note, or null when the
        /// base yields no item.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(19)]
        public SurveyProperty Note20
        {
            get
            {
                SurveyFieldNoteExp r = this[19];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[19];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note21
        /// <summary>
        /// Index 20 and PropertyOrder(20).
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
    [PropertyOrder(20)]
        public SurveyProperty Note21
        {
            get
            {
                SurveyFieldNoteExp r = this[20];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[20];
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion

        #region Note22
        /// <summary>
        /// Last slot: index 21 and PropertyOrder(21). No property here reads past index 21, so
        /// these properties cannot reach any item the base holds at a higher position.
        /// </summary>
        [PropertyOrder(21)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
    [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get
            {
                // Same lookup as in every other getter; with the item absent the property reads
                // null.
                SurveyFieldNoteExp r = this[21];
                SurveyProperty ret = null;
                if (r != null)
                {
                    ret = r.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp r = this[21];
                // Same guard as in every other setter: a null item means the assigned value is
                // dropped.
                if (r != null)
                {
                    r.Note = value;
                }
            }
        }
        #endregion
    }
}
