/*
 * Presents nineteen survey field notes for editing in a property grid, one property per slot of
 * the array handed to the base class. The constructor passes the array straight to
 * SurveyFieldNoteExpBase. Each NoteK property then reaches its slot through the inherited indexer
 * at position K-1, so Note1 reads this[0] and Note18 reads this[17]. A read returns that slot's
 * Note, or null when the indexer yields null. A write goes to the slot's Note and is dropped
 * without error when the slot is null. All eighteen properties share one description key and one
 * StringCollectionEditor; only the slot and the PropertyOrder value change.
 */
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;
using Autodesk.Gis.Map.Survey.Resource;
using Autodesk.Gis.Map.Survey.UI.Utils.Internals;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Exposes eighteen survey field notes as ordered, editable properties.
    /// </summary>
    class SurveyFieldNoteExpBase18 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Hands the array to the base class unchanged. Nothing here checks its length, so what
        /// happens for a slot past the end of the array is decided by the inherited indexer that
        /// every NoteK property calls.
        /// </summary>
        public SurveyFieldNoteExpBase18(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        { }


        /// <summary>
        /// The Editor attribute names StringCollectionEditor as the UITypeEditor for this value, so
        /// a property grid opens that editor instead of a plain text field. The same three
        /// attributes repeat on every NoteK below, and only the PropertyOrder number changes.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            // Returns the Note of slot 0 when the base indexer yields an object there, and null
            // otherwise, so an empty slot reads as a null value instead of raising a null
            // reference.
            get
            {
                // Null is the result that stays in place when the lookup below finds no object.
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18a0 = this[0];
                if (exp18a0 != null)
                {
                    objTemp = exp18a0.Note;
                }
                return objTemp;
            }
            // This class keeps no field of its own for the note, so both reads and writes go
            // through whatever object the indexer returns for slot 0.
            set
            {
                SurveyFieldNoteExp exp18a0 = this[0];
                // When slot 0 is null the assignment is skipped without notice: the caller gets no
                // exception, and a later read still returns null.
                if (exp18a0 != null)
                {
                    exp18a0.Note = value;
                }
            }
        }

        /// <summary>
        /// Note2 follows the Note1 pattern one slot on, with PropertyOrder(1) and this[1].
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty objTemp = null;
                // Index 1 here matches PropertyOrder(1) above. Keeping the two numbers equal is
                // what ties each PropertyOrder value to its array slot.
                SurveyFieldNoteExp exp18b1 = this[1];
                if (exp18b1 != null)
                {
                    objTemp = exp18b1.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18b1 = this[1];
                // If slot 1 is null, the assignment is not applied, just as with Note1.
                if (exp18b1 != null)
                {
                    exp18b1.Note = value;
                }
            }
        }

        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18c2 = this[2];
                if (exp18c2 != null)
                {
                    objTemp = exp18c2.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18c2 = this[2];
                if (exp18c2 != null)
                {
                    exp18c2.Note = value;
                }
            }
        }

        /// <summary>
        /// Note4 pairs PropertyOrder(3) with this[3]. For any NoteK in this class, both numbers are
        /// K-1.
        /// </summary>
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18d3 = this[3];
                if (exp18d3 != null)
                {
                    objTemp = exp18d3.Note;
                }
                return objTemp;
            }
            set
            {
                // Note4's setter guards slot 3 the same way, so writing to a missing slot does
                // nothing.
                SurveyFieldNoteExp exp18d3 = this[3];
                if (exp18d3 != null)
                {
                    exp18d3.Note = value;
                }
            }
        }

        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty objTemp = null;
                // For Note5, K is 5, so the lookup is this[4]. A null result leaves objTemp at
                // null.
                SurveyFieldNoteExp exp18e4 = this[4];
                if (exp18e4 != null)
                {
                    objTemp = exp18e4.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18e4 = this[4];
                if (exp18e4 != null)
                {
                    exp18e4.Note = value;
                }
            }
        }

        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18f5 = this[5];
                if (exp18f5 != null)
                {
                    objTemp = exp18f5.Note;
                }
                return objTemp;
            }
            set
            {
                // Setting Note6 touches only slot 5; the other seventeen slots are neither read
                // nor changed.
                SurveyFieldNoteExp exp18f5 = this[5];
                if (exp18f5 != null)
                {
                    exp18f5.Note = value;
                }
            }
        }

        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18g6 = this[6];
                if (exp18g6 != null)
                {
                    objTemp = exp18g6.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18g6 = this[6];
                if (exp18g6 != null)
                {
                    exp18g6.Note = value;
                }
            }
        }

        /// <summary>
        /// Note8 reaches slot 7. Changing a PropertyOrder number without changing the matching
        /// index would pair that position with the wrong note.
        /// </summary>
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18h7 = this[7];
                if (exp18h7 != null)
                {
                    objTemp = exp18h7.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18h7 = this[7];
                if (exp18h7 != null)
                {
                    exp18h7.Note = value;
                }
            }
        }

        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty objTemp = null;
                // Note9 looks up slot 8. The getter's three steps are the same in all eighteen
                // properties: start with null, fetch the slot, and take its Note if the slot is
                // present.
                SurveyFieldNoteExp exp18i8 = this[8];
                if (exp18i8 != null)
                {
                    objTemp = exp18i8.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18i8 = this[8];
                if (exp18i8 != null)
                {
                    exp18i8.Note = value;
                }
            }
        }

        /// <summary>
        /// Note10 is the tenth property, so it uses PropertyOrder(9) and this[9], not index 10.
        /// </summary>
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18i9 = this[9];
                if (exp18i9 != null)
                {
                    objTemp = exp18i9.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18i9 = this[9];
                if (exp18i9 != null)
                {
                    exp18i9.Note = value;
                }
            }
        }

        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty objTemp = null;
                // Note11 reads slot 10, the index being K = 11 minus one.
                SurveyFieldNoteExp exp18j10 = this[10];
                if (exp18j10 != null)
                {
                    objTemp = exp18j10.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18j10 = this[10];
                if (exp18j10 != null)
                {
                    exp18j10.Note = value;
                }
            }
        }

        /// <summary>
        /// Note12 maps to slot 11 under the K-1 rule.
        /// </summary>
        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18k11 = this[11];
                if (exp18k11 != null)
                {
                    objTemp = exp18k11.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18k11 = this[11];
                if (exp18k11 != null)
                {
                    exp18k11.Note = value;
                }
            }
        }

        /// <summary>
        /// Note13 maps to slot 12 and to PropertyOrder(12).
        /// </summary>
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note13
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18l12 = this[12];
                if (exp18l12 != null)
                {
                    objTemp = exp18l12.Note;
                }
                return objTemp;
            }
            set
            {
                // Note13's setter writes to slot 12 only when an object is present there.
                SurveyFieldNoteExp exp18l12 = this[12];
                if (exp18l12 != null)
                {
                    exp18l12.Note = value;
                }
            }
        }

        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note14
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18m13 = this[13];
                if (exp18m13 != null)
                {
                    objTemp = exp18m13.Note;
                }
                return objTemp;
            }
            set
            {
                // A write to Note14 lands on slot 13 only when that slot holds an object.
                SurveyFieldNoteExp exp18m13 = this[13];
                if (exp18m13 != null)
                {
                    exp18m13.Note = value;
                }
            }
        }

        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note15
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp18n14 = this[14];
                if (exp18n14 != null)
                {
                    objTemp = exp18n14.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18n14 = this[14];
                if (exp18n14 != null)
                {
                    exp18n14.Note = value;
                }
            }
        }

        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note16
        {
            get
            {
                SurveyProperty objTemp = null;
                // Note16 reads slot 15 and returns null for an empty slot, just as the lower notes
                // do.
                SurveyFieldNoteExp exp18o15 = this[15];
                if (exp18o15 != null)
                {
                    objTemp = exp18o15.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18o15 = this[15];
                if (exp18o15 != null)
                {
                    exp18o15.Note = value;
                }
            }
        }

        /// <summary>
        /// Note17 pairs PropertyOrder(16) with this[16].
        /// </summary>
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note17
        {
            get
            {
                SurveyProperty objTemp = null;
                // For K = 17 the index is 16, and a null slot again yields a null Note17.
                SurveyFieldNoteExp exp18p16 = this[16];
                if (exp18p16 != null)
                {
                    objTemp = exp18p16.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18p16 = this[16];
                if (exp18p16 != null)
                {
                    exp18p16.Note = value;
                }
            }
        }

        /// <summary>
        /// Note18 is the last property and reaches slot 17, the highest index this class touches.
        /// Any array entries past index 17 are never reached through these properties.
        /// </summary>
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note18
        {
            get
            {
                SurveyProperty objTemp = null;
                // this[17] is the last index read. With fewer than eighteen entries, what it
                // returns depends on the base indexer.
                SurveyFieldNoteExp exp18q17 = this[17];
                if (exp18q17 != null)
                {
                    objTemp = exp18q17.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp18q17 = this[17];
                // Writes to Note18 use the same null guard, so a value set on an absent last slot
                // is dropped.
                if (exp18q17 != null)
                {
                    exp18q17.Note = value;
                }
            }
        }

    }
}
