/*
 * Shows a group of survey field-note objects in a property grid as one expandable item with a
 * fixed number of note rows. The base class holds an array of SurveyFieldNoteExp entries and hands
 * them out through an indexer that checks bounds. Each derived class SurveyFieldNoteExpBase1
 * through SurveyFieldNoteExpBase8 adds Note properties, and NoteK reads and writes the Note of the
 * entry at index K-1. Row order comes from PropertyOrder values that equal those indexes, and
 * every row carries the same description key and editor type. Reading an absent entry gives null
 * and writing to one is dropped, so an array shorter than the row count does not throw from these
 * properties.
 */
using System.ComponentModel;
using System.Drawing.Design;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    [TypeConverter(typeof(PropertySorterConverter))]
    public partial class SurveyFieldNoteExpBase : SurveyBaseExp
    {
        /// <summary>
        /// Holds the entries that the Note rows read from and write to. It starts as null; Values
        /// then returns null, and the indexer returns null for every index from 0 up.
        /// </summary>
        private SurveyFieldNoteExp[] objToExpColl = null;

        /// <summary>
        /// Gives null as the survey object for the group as a whole. Code that works through
        /// SurveyBaseExp.SurveyObject gets nothing from this item, so the individual entries can
        /// only be reached through Values or the indexer.
        /// </summary>
        public override object SurveyObject
        {
            get
            {
                return null;
            }
        }

        /// <summary>
        /// Returns an empty string, so wherever this item is turned into text it shows blank.
        /// Without this override, object.ToString would show the type's full name.
        /// </summary>
        public override string ToString()
        {
            return "";
        }

        /// <summary>
        /// Hidden from the property grid so that only the NoteK rows of the derived classes show.
        /// It returns the same array instance that the indexer reads, not a copy, so a change made
        /// to an element through it is seen by the rows.
        /// </summary>
        [Browsable(false)]
        public SurveyFieldNoteExp[] Values
        {
            get
            {
                return this.objToExpColl;
            }
        }

        /// <summary>
        /// Maps a row position to its entry. It returns null when the array is null or when the
        /// index is at or past its end: with three entries, this[2] gives the third one and this[3]
        /// gives null. Hidden from the grid like Values.
        /// </summary>
        [Browsable(false)]
        public SurveyFieldNoteExp this[int index]
        {
            get
            {
                // The null test comes first so that Length is never read on a null array, because
                // && stops at the first false operand. The test covers only the upper end: a
                // negative index reaches the array access, which throws IndexOutOfRangeException.
                // The Note properties pass only fixed indexes from 0 to 7.
                return this.objToExpColl != null && this.objToExpColl.Length > index ?
                        this.objToExpColl[index] : null;
            }
        }
    }

    /// <summary>
    /// Variant with one row, exposing only Note1 on entry 0. Entries from index 1 onward have no
    /// row here and are reachable only through Values or the indexer.
    /// </summary>
    internal class SurveyFieldNoteExpBase1 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array straight on to the base constructor and makes no length check of its
        /// own.
        /// </summary>
        public SurveyFieldNoteExpBase1(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }

        /// <summary>
        /// PropertyOrder 0 puts this row first. The GlobalizedDescription key is the same one that
        /// every Note row in every variant passes, and the Editor attribute names
        /// StringCollectionEditor as this row's UITypeEditor.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            // Returns the Note of entry 0. It gives null when that entry is absent because the
            // array is null or empty, or because element 0 itself is null.
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            // Writes through to the Note of entry 0. When there is no entry the value is dropped
            // without an error, so a later read still gives null.
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Variant with two rows: Note1 on entry 0 and Note2 on entry 1.
    /// </summary>
    internal class SurveyFieldNoteExpBase2 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Same pass-through as the other variants; the number of rows is fixed by the properties
        /// declared below, not by the length of the array passed in.
        /// </summary>
        public SurveyFieldNoteExpBase2(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }
       
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        /// <summary>
        /// PropertyOrder 1 places this row after Note1. In every variant a row's order value equals
        /// the index it reads, which keeps the display order the same as the array order.
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            // With a one-element array, the indexer finds Length 1 not greater than 1 and returns
            // null, so this row reads null while Note1 still shows entry 0.
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            // Changes only entry 1; entry 0 is left as it was, so the two rows can be edited
            // independently of each other.
            set
            {
                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Variant with three rows on indexes 0 to 2. With a four-element array, index 3 would have no
    /// row in this class.
    /// </summary>
    internal class SurveyFieldNoteExpBase3 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array unchanged to the base constructor, like the other variants.
        /// </summary>
        public SurveyFieldNoteExpBase3(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }
       
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            // A null value is stored as given; only an absent entry stops the write, not a null
            // value.
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        /// <summary>
        /// PropertyOrder 2 makes this the last of the three rows.
        /// </summary>
        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty property =  null;

                // With a two-element array, this[2] fails the Length > 2 test and returns null, so
                // this row stays empty.
                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            // Entry 2 is looked up again on every write instead of being kept from the getter, so
            // the write goes to whatever sits at that index at the moment of the write.
            set
            {
                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Variant with four rows, Note1 to Note4 on indexes 0 to 3.
    /// </summary>
    internal class SurveyFieldNoteExpBase4 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Hands the array to the base class; nothing checks that it has four elements.
        /// </summary>
        public SurveyFieldNoteExpBase4(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }
       
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        /// <summary>
        /// PropertyOrder 3 puts this after Note3, as the fourth and last row.
        /// </summary>
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            // If element 3 of a four-element array is null, the indexer returns that null and this
            // row reads null, just as it would if the array held only three entries.
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            // The SurveyProperty reference is assigned directly to the entry's Note, so the entry
            // and the caller hold the same object afterwards.
            set
            {
                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Variant with five rows on indexes 0 to 4.
    /// </summary>
    internal class SurveyFieldNoteExpBase5 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array through to the base class without checking it.
        /// </summary>
        public SurveyFieldNoteExpBase5(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }
       
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        /// <summary>
        /// PropertyOrder 4 sets this as the fifth row; the description key is again the shared one,
        /// so this row cannot be told apart from the others by its description.
        /// </summary>
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty property =  null;

                // Index 4 needs at least five elements; with exactly five, Length 5 > 4 holds and
                // the last entry is returned.
                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            // When fewer than five entries are held, this setter does nothing, and a value edited
            // into the row is lost without any error.
            set
            {
                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Variant with six rows on indexes 0 to 5.
    /// </summary>
    internal class SurveyFieldNoteExpBase6 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array through to the base class without checking it.
        /// </summary>
        public SurveyFieldNoteExpBase6(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }
       
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        /// <summary>
        /// PropertyOrder 5 places this row sixth, after Note5.
        /// </summary>
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty property =  null;

                // Reads index 5; arrays of length 0 to 5 all make this row null.
                SurveyFieldNoteExp objToExp = this[5];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            // Writes to entry 5 only, and only when it is present.
            set
            {
                SurveyFieldNoteExp objToExp = this[5];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Variant with seven rows on indexes 0 to 6.
    /// </summary>
    internal class SurveyFieldNoteExpBase7 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array through to the base class without checking it.
        /// </summary>
        public SurveyFieldNoteExpBase7(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }
       
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[5];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[5];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        /// <summary>
        /// PropertyOrder 6 puts this row seventh, after Note6.
        /// </summary>
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty property =  null;

                // With a seven-element array, Length 7 > 6 passes and the last element is
                // returned; with six elements, this row is null.
                SurveyFieldNoteExp objToExp = this[6];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            // Writes to entry 6 only when it is present; otherwise the value is dropped.
            set
            {
                SurveyFieldNoteExp objToExp = this[6];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Variant with eight rows on indexes 0 to 7, the most rows of any variant here. Entries from
    /// index 8 onward have no row in any class.
    /// </summary>
    internal class SurveyFieldNoteExpBase8 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array through to the base class without checking it.
        /// </summary>
        public SurveyFieldNoteExpBase8(SurveyFieldNoteExp[] objToExpColl) : base(objToExpColl) { }
       
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[0];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[1];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[2];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    property = objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[3];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[4];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[5];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[5];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty property =  null;

                SurveyFieldNoteExp objToExp = this[6];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            set
            {
                SurveyFieldNoteExp objToExp = this[6];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }

        /// <summary>
        /// PropertyOrder 7 makes this the eighth and last row.
        /// </summary>
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty property =  null;

                // Index 7 is the highest any Note property passes to the indexer; an array needs
                // at least eight elements for this row to show a value.
                SurveyFieldNoteExp objToExp = this[7];

                if (objToExp != null)
                {
                    property =objToExp.Note;
                }

                return property;
            }
            // As in every other Note setter, an absent entry at index 7 makes this a no-op, not an
            // error.
            set
            {
                SurveyFieldNoteExp objToExp = this[7];

                if (objToExp != null)
                {
                    objToExp.Note = value;
                }
            }
        }
    }
}
