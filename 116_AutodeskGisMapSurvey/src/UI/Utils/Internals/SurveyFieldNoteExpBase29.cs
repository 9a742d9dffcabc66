/*
 * Exposes the field notes given to the constructor as 29 separately named properties, Note1 to
 * Note29, each marked with property-grid attributes for display and editing. The constructor hands
 * the array to SurveyFieldNoteExpBase, and every property reads or writes through the base indexer
 * at a fixed zero-based slot: Note n uses slot n minus one. A getter yields null and a setter does
 * nothing when its slot returns a null entry, so slots without a note are tolerated. PropertyOrder
 * gives each row a position equal to its slot, and all rows share one editor type and one
 * localized description key.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing.Design;
using System.Resources;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.Survey.Resource;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// LayoutKind.Auto lets the runtime choose the memory layout of the instance data; the class
    /// declares no fields of its own, so every value it touches is held by the base class.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    internal class SurveyFieldNoteExpBase29 : SurveyFieldNoteExpBase
    {
        #region Constructors

        /// <summary>
        /// Passes the caller's array to the base constructor and adds no logic of its own. What
        /// happens with a null or short array is decided there; the properties below reach the
        /// notes only through the base indexer, with indices 0 to 28.
        /// </summary>
        public SurveyFieldNoteExpBase29(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        {
        }

        #endregion Constructors

        #region Properties

        /// <summary>
        /// These three attributes repeat on every property, and only the PropertyOrder value
        /// changes. That value equals the slot index, so Note1 (order 0, slot 0) is listed first
        /// and Note29 (order 28, slot 28) last. Editor names StringCollectionEditor as the
        /// UITypeEditor for the value, and the description comes from the one shared resource key,
        /// so all 29 rows show the same text.
        /// </summary>
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // Reads slot 0 through the base indexer and returns the note stored on that entry, or
            // null when the entry itself is null.
            get
            {
                // Starts as null so that a missing entry falls through to the final return without
                // a separate branch.
                SurveyProperty r__ = null;
                // The indexer is consulted on every read rather than cached, so a change made
                // elsewhere to the entry at slot 0 shows up on the next get.
                var fld__ = this[0];
                // This guards only against a null entry. A present entry's Note is returned as it
                // is, and it may itself be null, so a null result does not tell a missing entry
                // apart from an empty note.
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                // Single exit: either the Note taken from the entry or the initial null.
                return r__;
            }
            // Writes the incoming value onto the entry at slot 0. When that entry is null the
            // value is dropped and no error is raised, so a set does not prove the value was
            // stored.
            set
            {
                // Looked up afresh rather than reusing anything from the getter; each accessor
                // stands alone.
                var fld__ = this[0];
                if (fld__ != null)
                {
                    // Replaces the entry's Note with value. A null value is passed through
                    // unchanged, so assigning null clears the note on an existing entry.
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Same pattern as Note1, shifted by one: Note2 pairs order 1 with slot 1.
        /// </summary>
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[1];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                // The slot number here must match the one in the getter; if they differ, the row
                // shows one entry and edits another.
                var fld__ = this[1];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note3 pairs order 2 with slot 2. Its accessors follow the Note1 null rules and differ
        /// only in the index.
        /// </summary>
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[2];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[2];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note4 uses slot 3 and order 3; a null entry there makes the row read as null and
        /// discards edits.
        /// </summary>
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[3];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[3];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note5 reads and writes slot 4 and is listed fifth because of its order value of 4.
        /// </summary>
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[4];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[4];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note6 uses slot 5 and order 5. The index is a literal in both accessors, so renumbering
        /// a property means changing the attribute and both indexer calls together.
        /// </summary>
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[5];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[5];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note7 maps to slot 6 with order 6; the name's number minus one gives both, for example 7
        /// − 1 = 6.
        /// </summary>
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[6];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[6];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note8 uses slot 7 and order 7. Getting returns the entry's Note or null, and setting
        /// writes only when the entry exists.
        /// </summary>
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[7];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[7];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note9 uses slot 8 and order 8, with the same editor and description as every other row.
        /// </summary>
        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[8];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[8];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note10 uses slot 9 and order 9; from here the slot index has one digit fewer than the
        /// name's number suggests, for example 10 maps to 9.
        /// </summary>
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[9];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            // Like every setter in this class, this one returns no status; a caller that needs to
            // know whether the write landed must check the entry at slot 9 itself.
            set
            {
                var fld__ = this[9];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note11 uses slot 10 and order 10.
        /// </summary>
        [PropertyOrder(10)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[10];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[10];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note12 uses slot 11 and order 11; a null entry at slot 11 leaves this row empty and
        /// read-only in effect, since edits are dropped.
        /// </summary>
        [PropertyOrder(11)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[11];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[11];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note13 uses slot 12 and order 12.
        /// </summary>
        [PropertyOrder(12)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[12];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[12];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note14 uses slot 13 and order 13; the getter hands back the entry's own Note reference,
        /// not a copy made here.
        /// </summary>
        [PropertyOrder(13)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[13];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[13];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note15 uses slot 14 and order 14.
        /// </summary>
        [PropertyOrder(14)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[14];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[14];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note16 uses slot 15 and order 15.
        /// </summary>
        [PropertyOrder(15)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note16
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[15];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[15];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note17 uses slot 16 and order 16; the description key is the same as on every other row,
        /// so it names no specific slot.
        /// </summary>
        [PropertyOrder(16)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[16];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[16];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note18 uses slot 17 and order 17.
        /// </summary>
        [PropertyOrder(17)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[17];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[17];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note19 uses slot 18 and order 18.
        /// </summary>
        [PropertyOrder(18)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[18];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[18];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note20 uses slot 19 and order 19, the twentieth row by position.
        /// </summary>
        [PropertyOrder(19)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[19];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[19];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note21 uses slot 20 and order 20.
        /// </summary>
        [PropertyOrder(20)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[20];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[20];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note22 uses slot 21 and order 21; reading it when slot 21 yields null returns null
        /// without touching any other slot.
        /// </summary>
        [PropertyOrder(21)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[21];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[21];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note23 uses slot 22 and order 22.
        /// </summary>
        [PropertyOrder(22)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[22];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[22];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note24 uses slot 23 and order 23.
        /// </summary>
        [PropertyOrder(23)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[23];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[23];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note25 uses slot 24 and order 24.
        /// </summary>
        [PropertyOrder(24)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note25
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[24];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[24];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note26 uses slot 25 and order 25.
        /// </summary>
        [PropertyOrder(25)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[25];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[25];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note27 uses slot 26 and order 26.
        /// </summary>
        [PropertyOrder(26)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note27
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[26];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[26];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note28 uses slot 27 and order 27.
        /// </summary>
        [PropertyOrder(27)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[27];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                var fld__ = this[27];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        /// <summary>
        /// Note29 is the last row: slot 28 and order 28, the highest index any property here passes
        /// to the base indexer. Entries beyond slot 28 have no property of their own in this class.
        /// </summary>
        [PropertyOrder(28)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note29
        {
            get
            {
                SurveyProperty r__ = null;
                var fld__ = this[28];
                if (fld__ != null)
                {
                    r__ = fld__.Note;
                }
                return r__;
            }
            set
            {
                // Last lookup of the class; as with every other setter, a null entry at slot 28
                // means the assignment below is skipped.
                var fld__ = this[28];
                if (fld__ != null)
                {
                    fld__.Note = value;
                }
            }
        }

        #endregion Properties
    }
}
