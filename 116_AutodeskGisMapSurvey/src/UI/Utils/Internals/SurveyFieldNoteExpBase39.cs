/*
 * Exposes the Note of each SurveyFieldNoteExp held by the base class as its own SurveyProperty
 * property, Note1 through Note39, so a property view can show and edit each one separately. Each
 * property is bound to one fixed index of the base indexer: NoteN reads and writes this[N - 1], so
 * Note1 uses index 0 and Note39 uses index 38. Getters return null and setters do nothing when the
 * indexer gives null for that index. The class adds no fields, so every read and write goes
 * through the base indexer at the time of the call.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;

using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.UI;
using Autodesk.Gis.Map.Survey.UI.Utils;


namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Exposes up to 39 <see cref="SurveyFieldNoteExp"/> note expressions as properties for the property view.
    /// </summary>
    internal class SurveyFieldNoteExpBase39 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Initialize a new instance of this class
        /// </summary>
        public SurveyFieldNoteExpBase39(SurveyFieldNoteExp[] noteExps)
            : base(noteExps)
        {
        }


        #region Custom properties for SurveyFieldNoteExp

        #region Note1

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // Reads the note at index 0. The index is always the number in the property name minus
            // one, so Note1 maps to 0.
            get
            {
                // Starts as null so that an empty index yields null to the property view instead
                // of failing on a member access.
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[0];
                // This check is what keeps the getter from throwing when the base indexer gives no
                // note for index 0.
                if (note != null)
                {
                    obj = note.Note;
                }
                // Returns whatever note.Note held, which may itself be null. The getter adds no
                // default value and does no conversion.
                return obj;
            }
            // Writes the value into the Note at index 0. When that index gives null, the
            // assignment is skipped and the new value is dropped without any error or notice.
            set
            {
                // Looks the note up again rather than reusing a stored reference, so the setter
                // acts on whatever the base holds at the moment of the call.
                SurveyFieldNoteExp note = this[0];
                if (note != null)
                {
                    // A null value is not filtered here and reaches note.Note unchanged. Any
                    // validation is left to the Note setter itself.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note2

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            // Works the same way as Note1 but on index 1, showing the second note expression's
            // Note, or null when that index is empty.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[1];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Index 1 here must match the getter's index 1. A mismatch would make the grid
                // show one note while editing another.
                SurveyFieldNoteExp note = this[1];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note3

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            // Note3 uses index 2, and its PropertyOrder of 2 equals this index, so display order
            // follows index order throughout the class.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[2];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Writes only when index 2 holds a note. Nothing is created for an empty index, so
                // the edit is lost.
                SurveyFieldNoteExp note = this[2];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note4

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            // Note4 reads index 3 and returns null when the indexer gives no note there.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[3];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[3];
                if (note != null)
                {
                    // Assigning to note.Note changes the SurveyFieldNoteExp object that the base
                    // indexer returned. This class makes no copy of it.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note5

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            // Note5 maps to index 4 (5 minus 1). The getter yields that entry's Note, or null.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[4];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[4];
                // The null test guards the write, so an empty index 4 is skipped instead of
                // raising a NullReferenceException.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note6

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            // Index 5 backs Note6. Reading never changes the underlying note; only the setter
            // does.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[5];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Setting Note6 when index 5 is empty has no effect, so the next read still
                // returns null.
                SurveyFieldNoteExp note = this[5];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note7

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            // Index 6 feeds Note7. The local obj stays null until a note is found, and that null
            // becomes the result for an empty index.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[6];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Keeps the same index 6 as the getter, so the value the grid shows is the one it
                // edits.
                SurveyFieldNoteExp note = this[6];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note8

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            // Note8 reads index 7 through the base indexer each time it is asked, with no value
            // cached in this class.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[7];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[7];
                if (note != null)
                {
                    // The value replaces the Note at index 7 as a whole. Nothing here merges it
                    // with the earlier value.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note9

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            // Index 8 holds the ninth note. The getter returns its Note, or null when the indexer
            // gives null.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[8];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Fetches index 8 again for the write. A null result means the incoming value is
                // ignored.
                SurveyFieldNoteExp note = this[8];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note10

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            // Note10 uses index 9. The first two-digit name still follows N minus 1, and its
            // PropertyOrder of 9 places it right after Note9.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[9];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[9];
                if (note != null)
                {
                    // Writes straight into the note at index 9. Whether the value is accepted is
                    // decided by the Note setter, not by this class.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note11

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(10)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            // Index 10 backs Note11. With an empty index, the property view receives null.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[10];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // The index 10 is fixed in code. The setter never falls back to another note when
                // this one is missing.
                SurveyFieldNoteExp note = this[10];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note12

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(11)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            // Note12 reads index 11. Because no field holds the value, two reads in a row can
            // differ if the base contents change between them.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[11];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[11];
                if (note != null)
                {
                    // The assignment to the Note at index 11 happens only after the null test
                    // passes.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note13

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(12)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            // Note13 is backed by index 12 and returns null when that index is empty.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[12];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // The getter and setter both use index 12, which keeps Note13 bound to a single
                // entry.
                SurveyFieldNoteExp note = this[12];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note14

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(13)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            // Note14 reads index 13. A grid that honours the Editor attribute edits this value
            // with StringCollectionEditor and hands the result back through the setter.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[13];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[13];
                if (note != null)
                {
                    // Stores the edited value at index 13 only if a note exists there.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note15

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(14)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            // Index 14 backs Note15. Its PropertyOrder of 14 equals the index, as with every other
            // property here.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[14];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[14];
                // Looks up index 14 for the write. With no note there, the call returns without
                // doing anything.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note16

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(15)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note16
        {
            // Note16 reads index 15. Every NoteN shares the description key SurveyFieldNoteDesc,
            // so only the name and order tell them apart in the grid.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[15];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[15];
                if (note != null)
                {
                    // Writes the value into the note at index 15. A null value is passed through
                    // as is.
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note17

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(16)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            // Index 16 backs Note17, giving its Note or null.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[16];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // The setter repeats the index-16 lookup. A missing note means the edit is dropped
                // silently.
                SurveyFieldNoteExp note = this[16];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note18

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(17)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            // Note18 maps to index 17 (18 minus 1).
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[17];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Index 17 must stay in step with the getter above.
                SurveyFieldNoteExp note = this[17];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note19

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(18)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19
        {
            // Note19 reads index 18, returning null for an empty index.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[18];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[18];
                if (note != null)
                {
                    // Replaces the Note at index 18 when the note exists.
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note20

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(19)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            // Note20 is backed by index 19, which is halfway through the 39 indexes 0 to 38.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[19];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // A null note at index 19 turns this write into a no-op.
                SurveyFieldNoteExp note = this[19];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note21

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(20)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            // Note21 reads index 20. An empty index shows as null.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[20];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[20];
                if (note != null)
                {
                    // Stores the value into the note at index 20. It is not copied or checked
                    // here.
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note22

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(21)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            // Note22 maps to index 21 (22 minus 1).
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[21];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // The write targets index 21 and is skipped when no note is there.
                SurveyFieldNoteExp note = this[21];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note23

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(22)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            // Note23 reads index 22 and gives null when that index is empty.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[22];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Index 22 is used for both the getter and the setter of Note23.
                SurveyFieldNoteExp note = this[22];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note24

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(23)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            // Note24 reads index 23. The getter has no side effects on the note.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[23];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[23];
                if (note != null)
                {
                    // Assigns to the note at index 23 only after the null check has passed.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note25

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(24)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note25
        {
            // Index 24 backs Note25, with PropertyOrder 24 matching it.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[24];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Looks up index 24 again for the write rather than using the getter's earlier
                // result.
                SurveyFieldNoteExp note = this[24];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note26

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(25)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26
        {
            // Note26 reads index 25, returning that note's Note or null.
            get
            {


                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[25];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[25];
                if (note != null)
                {
                    // Writes into the note at index 25. Nothing is created if that index is empty.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note27

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(26)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note27
        {
            // Note27 maps to index 26 (27 minus 1).
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[26];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // An empty index 26 makes the setter drop the value.
                SurveyFieldNoteExp note = this[26];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note28

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(27)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28
        {
            // Note28 reads index 27. It shows null when the indexer gives no note.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[27];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[27];
                if (note != null)
                {
                    // Replaces the Note of the note at index 27 when one is present.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note29

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(28)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note29
        {
            // Index 28 backs Note29. The pattern stays NoteN to index N minus 1 through to the
            // end.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[28];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // The lookup at index 28 must match the getter's index.
                SurveyFieldNoteExp note = this[28];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note30

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(29)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note30
        {
            // Note30 reads index 29, returning null for an empty index.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[29];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[29];
                if (note != null)
                {
                    // Stores the value in the note at index 29. A null value passes through
                    // unchanged.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note31

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(30)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note31
        {
            // Note31 maps to index 30 (31 minus 1).
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[30];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Without a note at index 30, the assignment never happens.
                SurveyFieldNoteExp note = this[30];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note32

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(31)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note32
        {
            // Note32 reads index 31. No value is cached between calls.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[31];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[31];
                if (note != null)
                {
                    // Writes to the note at index 31 only when it exists.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note33

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(32)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note33
        {
            // Index 32 backs Note33, with PropertyOrder 32.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[32];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Fetches index 32 again before writing.
                SurveyFieldNoteExp note = this[32];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note34

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(33)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note34
        {
            // Note34 reads index 33 and gives null for an empty index.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[33];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[33];
                if (note != null)
                {
                    // Replaces the Note of the note at index 33.
                    note.Note = value;
                }
            }
        }

        #endregion

        #region Note35

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(34)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note35
        {
            // Note35 maps to index 34 (35 minus 1).
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[34];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // An empty index 34 leaves the value unstored.
                SurveyFieldNoteExp note = this[34];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note36

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(35)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note36
        {
            // Note36 reads index 35, giving its Note or null.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[35];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[35];
                if (note != null)
                {
                    // Stores into the note at index 35. The Note setter decides what happens to
                    // the value from there.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note37

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(36)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note37
        {
            // Note37 is backed by index 36.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[36];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // The setter uses index 36, the same as the getter.
                SurveyFieldNoteExp note = this[36];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note38

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(37)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note38
        {
            // Note38 reads index 37, the second to last index used here.
            get
            {

                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[37];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                SurveyFieldNoteExp note = this[37];
                if (note != null)
                {
                    // Writes into the note at index 37 when one is present.
                    note.Note = value;
                }
            }
        }

        #endregion


        #region Note39

        /// <summary>
        /// Property note expression
        /// </summary>
        [PropertyOrder(38)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note39
        {
            // Note39 reads index 38, the highest index this class touches. A note beyond that
            // index has no property here.
            get
            {
                SurveyProperty obj = null;
                SurveyFieldNoteExp note = this[38];
                if (note != null)
                {
                    obj = note.Note;
                }
                return obj;
            }
            set
            {
                // Index 38 is the last one written. An empty index makes this a no-op like all the
                // others.
                SurveyFieldNoteExp note = this[38];
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        #endregion

        #endregion
    }
}
