/*
 * Presents a set of survey field note objects as thirty fixed, named properties, so each note's
 * text can be edited as its own entry. Property NoteN reads and writes the Note value of the
 * object that the base indexer returns at position N-1. Note1 therefore uses index 0 and Note30
 * uses index 29. The class keeps no fields of its own: the constructor hands the array to the
 * base, and every get or set goes back to the indexer on each call. A slot for which the indexer
 * yields null reads as null and ignores writes.
 */
using ACSMCOMP160;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Each of the thirty properties below follows the same pattern. Only two numbers change
    /// between them: the index passed to the base indexer and the PropertyOrder value. Both equal
    /// the number in the property name minus one. A new slot must copy the pattern and keep both
    /// numbers equal, or the name, the position and the underlying note will disagree.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1402:FileMayOnlyContainASingleClass", Justification = "file contains a single class.")]
    internal class SurveyFieldNoteExpBase30 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SurveyFieldNoteExpBase30"/> class.
        /// </summary>
        /// <param name="notes">list of <see cref="SurveyFieldNoteExp"/> items.</param>
        public SurveyFieldNoteExpBase30(SurveyFieldNoteExp[] notes)
            : base(notes)
        {
        }

        /// <summary>
        /// Gets or sets the Note1 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // Reads through the base indexer on every call instead of caching, so a change to the
            // slot shows up on the next read.
            get
            {
                // Starts as null so that a slot without a note object yields null to the caller
                // instead of throwing.
                SurveyProperty prop = null;

                // Note1 is the first slot, index 0, and PropertyOrder(0) also places it first.
                SurveyFieldNoteExp note = this[0];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            // Writes go straight into the note object found at index 0. Nothing is stored on this
            // class.
            set
            {
                SurveyFieldNoteExp note = this[0];

                // If index 0 holds no object, the assigned value is dropped without any error, and
                // a later read still returns null.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note2 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty prop = null;

                // Index 1 for Note2: the property number minus one, the same as its PropertyOrder
                // value.
                SurveyFieldNoteExp note = this[1];

                // Guards the dereference below. For a null slot the getter falls through and
                // returns the null set above.
                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[1];

                // A null slot ignores the value, and the setter gives callers no sign of whether
                // the write landed.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note3 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            // Same shape as Note1: fetch the slot, copy its Note if the slot is present, otherwise
            // return null.
            get
            {
                SurveyProperty prop = null;

                // Note3 maps to index 2.
                SurveyFieldNoteExp note = this[2];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                // The setter fetches index 2 again by itself and reuses nothing from an earlier
                // get.
                SurveyFieldNoteExp note = this[2];

                if (note != null)
                {
                    // The value is assigned without any check, so a null value passes through to
                    // the note object unchanged.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note4 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty prop = null;

                // Index 3 here. If this number and the name disagreed, Note4 would show and
                // overwrite another slot's text.
                SurveyFieldNoteExp note = this[3];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[3];

                // Only the note's Note member is touched; the setter changes no other member of
                // the note object.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note5 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty prop = null;

                // Note5 reads index 4.
                SurveyFieldNoteExp note = this[4];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Returns the note's current Note, or null when index 4 held nothing.
                return prop;
            }

            set
            {
                // Index 4 again, matching the getter, so a value written through Note5 is read
                // back through Note5.
                SurveyFieldNoteExp note = this[4];

                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note6 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty prop = null;

                // Note6 maps to index 5, and PropertyOrder(5) keeps it sixth in order.
                SurveyFieldNoteExp note = this[5];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            // The Editor attribute on this property names StringCollectionEditor as its
            // UITypeEditor. Whatever that editor produces arrives here as value.
            set
            {
                SurveyFieldNoteExp note = this[5];

                if (note != null)
                {
                    // Writes the edited value into the note object held at index 5.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note7 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty prop = null;

                // Note7 uses index 6.
                SurveyFieldNoteExp note = this[6];

                // Without this check, an empty slot at index 6 would throw a
                // NullReferenceException on the next line.
                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[6];

                // An empty slot at index 6 leaves the write with nowhere to go, so it is skipped.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note8 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            // The getter does not read the private state of other slots; it looks only at index 7.
            get
            {
                SurveyProperty prop = null;

                // Note8 maps to index 7.
                SurveyFieldNoteExp note = this[7];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[7];

                if (note != null)
                {
                    // Stores into index 7 only. The neighbouring slots at 6 and 8 are unaffected.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note9 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty prop = null;

                // Note9 maps to index 8.
                SurveyFieldNoteExp note = this[8];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Yields the Note from index 8, or null if that slot is empty.
                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[8];

                // A missing note at index 8 turns this assignment into a no-op.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note10 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty prop = null;

                // Note10 reads index 9. Two-digit names still follow the rule of number minus one.
                SurveyFieldNoteExp note = this[9];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Null here means either an empty slot at index 9 or a note whose Note is itself
                // null; callers cannot tell which.
                return prop;
            }

            set
            {
                // The same index 9 as the getter, so reads and writes of Note10 stay on one note.
                SurveyFieldNoteExp note = this[9];

                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note11 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty prop = null;

                // Note11 maps to index 10.
                SurveyFieldNoteExp note = this[10];

                // Skips the member access when index 10 is empty.
                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[10];

                // Drops the value silently if index 10 holds nothing.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note12 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty prop = null;

                // Note12 uses index 11.
                SurveyFieldNoteExp note = this[11];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                // The setter looks up index 11 afresh, so it writes to whatever object sits there
                // at the time of the call.
                SurveyFieldNoteExp note = this[11];

                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note13 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            get
            {
                SurveyProperty prop = null;

                // Note13 maps to index 12.
                SurveyFieldNoteExp note = this[12];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Returns the Note from index 12 or the initial null.
                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[12];

                // Guarded like the other setters; an empty slot at index 12 ignores the write.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note14 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note14
        {
            get
            {
                SurveyProperty prop = null;

                // Note14 uses index 13, and PropertyOrder(13) matches it.
                SurveyFieldNoteExp note = this[13];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[13];

                if (note != null)
                {
                    // Replaces the Note on the object at index 13 with the given value.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note15 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note15
        {
            get
            {
                SurveyProperty prop = null;

                // Note15 maps to index 14, the midpoint of the thirty slots.
                SurveyFieldNoteExp note = this[14];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                // Index 14 again for the write.
                SurveyFieldNoteExp note = this[14];

                if (note != null)
                {
                    // The value is stored on the note object, not on this class, so it stays with
                    // the note.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note16 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note16
        {
            get
            {
                SurveyProperty prop = null;

                // Note16 uses index 15.
                SurveyFieldNoteExp note = this[15];

                // A null slot at index 15 leaves prop as null.
                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[15];

                // With no object at index 15, nothing happens and no exception is raised.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note17 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note17
        {
            get
            {
                SurveyProperty prop = null;

                // Note17 maps to index 16.
                SurveyFieldNoteExp note = this[16];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Gives back the note text from index 16 or null.
                return prop;
            }

            set
            {
                // The write target is index 16, the same slot the getter reads.
                SurveyFieldNoteExp note = this[16];

                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note18 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note18
        {
            get
            {
                SurveyProperty prop = null;

                // Note18 uses index 17.
                SurveyFieldNoteExp note = this[17];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                // Index 17 is looked up again here rather than shared with the getter.
                SurveyFieldNoteExp note = this[17];

                if (note != null)
                {
                    // Stores the value on the note at index 17.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note19 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note19
        {
            get
            {
                SurveyProperty prop = null;

                // Note19 maps to index 18.
                SurveyFieldNoteExp note = this[18];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[18];

                // If index 18 is empty, the write is lost and a later read still returns null.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note20 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(19)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note20
        {
            get
            {
                SurveyProperty prop = null;

                // Note20 uses index 19.
                SurveyFieldNoteExp note = this[19];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Returns the Note at index 19, or null for an empty slot.
                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[19];

                // The guard keeps a missing note at index 19 from throwing during assignment.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note21 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(20)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note21
        {
            get
            {
                SurveyProperty prop = null;

                // Note21 maps to index 20.
                SurveyFieldNoteExp note = this[20];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                // Writes for Note21 go to index 20.
                SurveyFieldNoteExp note = this[20];

                if (note != null)
                {
                    // Assigns without checking whether the value is null.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note22 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(21)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note22
        {
            get
            {
                SurveyProperty prop = null;

                // Note22 uses index 21.
                SurveyFieldNoteExp note = this[21];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[21];

                // Skips the assignment when index 21 is empty.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note23 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(22)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note23
        {
            get
            {
                SurveyProperty prop = null;

                // Note23 maps to index 22.
                SurveyFieldNoteExp note = this[22];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Yields the note text at index 22 or null.
                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[22];

                if (note != null)
                {
                    // Updates the Note of the object at index 22.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note24 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note24
        {
            get
            {
                SurveyProperty prop = null;

                // Note24 uses index 23.
                SurveyFieldNoteExp note = this[23];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[23];

                if (note != null)
                {
                    // Stores the value into the note at index 23, if one exists.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note25 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note25
        {
            get
            {
                SurveyProperty prop = null;

                // Note25 maps to index 24.
                SurveyFieldNoteExp note = this[24];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Returns the Note from index 24, or null if the slot is empty.
                return prop;
            }

            set
            {
                // Index 24 again, so Note25 reads and writes the same note.
                SurveyFieldNoteExp note = this[24];

                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note26 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(25)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note26
        {
            get
            {
                SurveyProperty prop = null;

                // Note26 uses index 25.
                SurveyFieldNoteExp note = this[25];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[25];

                // The guard keeps a null slot at index 25 from throwing.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note27 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(26)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note27
        {
            get
            {
                SurveyProperty prop = null;

                // Note27 maps to index 26.
                SurveyFieldNoteExp note = this[26];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[26];

                if (note != null)
                {
                    // Writes the value into the note at index 26.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note28 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(27)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note28
        {
            get
            {
                SurveyProperty prop = null;

                // Note28 uses index 27.
                SurveyFieldNoteExp note = this[27];

                if (note != null)
                {
                    prop = note.Note;
                }

                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[27];

                // With nothing at index 27, the setter does nothing.
                if (note != null)
                {
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note29 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(28)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note29
        {
            get
            {
                SurveyProperty prop = null;

                // Note29 maps to index 28.
                SurveyFieldNoteExp note = this[28];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Returns the note text at index 28 or null.
                return prop;
            }

            set
            {
                SurveyFieldNoteExp note = this[28];

                if (note != null)
                {
                    // Assigns the value to the note at index 28.
                    note.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Note30 for SurveyFieldNote.
        /// </summary>
        [PropertyOrder(29)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note30
        {
            // The last slot: this is the highest index any property here reads. A note at index 30
            // or beyond has no property.
            get
            {
                SurveyProperty prop = null;

                // Note30 maps to index 29, the number minus one, matching PropertyOrder(29).
                SurveyFieldNoteExp note = this[29];

                if (note != null)
                {
                    prop = note.Note;
                }

                // Returns the Note from index 29, or null when that slot is empty.
                return prop;
            }

            set
            {
                // The setter uses index 29, the same slot as the getter.
                SurveyFieldNoteExp note = this[29];

                // As with every other slot, an empty index 29 makes the write a silent no-op.
                if (note != null)
                {
                    // Stores the value on the note at index 29.
                    note.Note = value;
                }
            }
        }
    }
}
