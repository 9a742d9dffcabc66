/*
 * Presents nineteen survey field notes for editing in a property grid, one property per slot of
 * the array handed to SurveyFieldNoteExpBase. Each NoteK property reaches its slot through the
 * inherited indexer at position K-1, so the properties cover indices 0 through 18. A getter
 * returns the slot's Note, or null when no object sits there. A setter stores the value on the
 * slot's object and does nothing when the slot is null. The class holds no state of its own, so
 * every read and write goes through the array the base class received.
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
    /// Exposes nineteen survey field notes as ordered, editable properties.
    /// </summary>
    class SurveyFieldNoteExpBase19 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array on unchanged; any bounds handling for the nineteen indices used below
        /// belongs to the base indexer, not to this constructor.
        /// </summary>
        public SurveyFieldNoteExpBase19(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        { }


        /// <summary>
        /// PropertyOrder(0) starts a run that climbs by one per property up to 18. The Editor
        /// attribute makes a property grid use StringCollectionEditor, registered as a
        /// UITypeEditor, for every NoteK.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            // Reads slot 0 through the base indexer and hands back its Note when the slot holds an
            // object, or null when it does not.
            get
            {
                // Starting at null is what gives an empty slot a null result instead of an
                // exception.
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp19a0 = this[0];
                if (exp19a0 != null)
                {
                    objTemp = exp19a0.Note;
                }
                return objTemp;
            }
            // Stores the incoming value on the object at slot 0. Nothing is cached here, so a
            // later read goes back through the indexer.
            set
            {
                SurveyFieldNoteExp exp19a0 = this[0];
                // A null slot makes the write a silent no-op: no exception is raised and nothing
                // is stored.
                if (exp19a0 != null)
                {
                    exp19a0.Note = value;
                }
            }
        }

        /// <summary>
        /// Note2 repeats the Note1 shape with both the order value and the index set to 1.
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty objTemp = null;
                // Slot 1 is looked up fresh on every get; no reference to it is held between
                // calls.
                SurveyFieldNoteExp exp19b1 = this[1];
                if (exp19b1 != null)
                {
                    objTemp = exp19b1.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19b1 = this[1];
                // A write to Note2 only takes effect when slot 1 is present.
                if (exp19b1 != null)
                {
                    exp19b1.Note = value;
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
                SurveyFieldNoteExp exp19c2 = this[2];
                if (exp19c2 != null)
                {
                    objTemp = exp19c2.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19c2 = this[2];
                if (exp19c2 != null)
                {
                    exp19c2.Note = value;
                }
            }
        }

        /// <summary>
        /// Note4 maps to index 3 under the K-1 rule, matching its PropertyOrder(3).
        /// </summary>
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp19d3 = this[3];
                if (exp19d3 != null)
                {
                    objTemp = exp19d3.Note;
                }
                return objTemp;
            }
            set
            {
                // Note4's setter applies the same guard to slot 3.
                SurveyFieldNoteExp exp19d3 = this[3];
                if (exp19d3 != null)
                {
                    exp19d3.Note = value;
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
                // Worked case: Note5 has K = 5, so it calls this[4] and returns that object's
                // Note, or null.
                SurveyFieldNoteExp exp19e4 = this[4];
                if (exp19e4 != null)
                {
                    objTemp = exp19e4.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19e4 = this[4];
                if (exp19e4 != null)
                {
                    exp19e4.Note = value;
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
                SurveyFieldNoteExp exp19f5 = this[5];
                if (exp19f5 != null)
                {
                    objTemp = exp19f5.Note;
                }
                return objTemp;
            }
            set
            {
                // Setting Note6 changes slot 5 alone; the other eighteen slots are untouched.
                SurveyFieldNoteExp exp19f5 = this[5];
                if (exp19f5 != null)
                {
                    exp19f5.Note = value;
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
                SurveyFieldNoteExp exp19g6 = this[6];
                if (exp19g6 != null)
                {
                    objTemp = exp19g6.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19g6 = this[6];
                if (exp19g6 != null)
                {
                    exp19g6.Note = value;
                }
            }
        }

        /// <summary>
        /// Note8 pairs PropertyOrder(7) with this[7]. If either number changed without the other,
        /// that position would show a different slot's note.
        /// </summary>
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp19h7 = this[7];
                if (exp19h7 != null)
                {
                    objTemp = exp19h7.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19h7 = this[7];
                if (exp19h7 != null)
                {
                    exp19h7.Note = value;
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
                // Note9 reads slot 8. The getter shape here, default to null, look up the slot,
                // and take Note if present, is the same in all nineteen properties.
                SurveyFieldNoteExp exp19i8 = this[8];
                if (exp19i8 != null)
                {
                    objTemp = exp19i8.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19i8 = this[8];
                if (exp19i8 != null)
                {
                    exp19i8.Note = value;
                }
            }
        }

        /// <summary>
        /// Note10 uses index 9, not 10, because the slots are counted from zero while the names
        /// start at one.
        /// </summary>
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp19i9 = this[9];
                if (exp19i9 != null)
                {
                    objTemp = exp19i9.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19i9 = this[9];
                if (exp19i9 != null)
                {
                    exp19i9.Note = value;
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
                // Note11 maps to slot 10.
                SurveyFieldNoteExp exp19j10 = this[10];
                if (exp19j10 != null)
                {
                    objTemp = exp19j10.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19j10 = this[10];
                if (exp19j10 != null)
                {
                    exp19j10.Note = value;
                }
            }
        }

        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp19k11 = this[11];
                if (exp19k11 != null)
                {
                    objTemp = exp19k11.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19k11 = this[11];
                if (exp19k11 != null)
                {
                    exp19k11.Note = value;
                }
            }
        }

        /// <summary>
        /// Note13 uses PropertyOrder(12) and slot 12.
        /// </summary>
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note13
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp19l12 = this[12];
                if (exp19l12 != null)
                {
                    objTemp = exp19l12.Note;
                }
                return objTemp;
            }
            set
            {
                // Writing Note13 requires a non-null slot 12; otherwise the value is discarded.
                SurveyFieldNoteExp exp19l12 = this[12];
                if (exp19l12 != null)
                {
                    exp19l12.Note = value;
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
                SurveyFieldNoteExp exp19m13 = this[13];
                if (exp19m13 != null)
                {
                    objTemp = exp19m13.Note;
                }
                return objTemp;
            }
            set
            {
                // A write to Note14 reaches slot 13 only if that slot holds an object.
                SurveyFieldNoteExp exp19m13 = this[13];
                if (exp19m13 != null)
                {
                    exp19m13.Note = value;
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
                SurveyFieldNoteExp exp19n14 = this[14];
                if (exp19n14 != null)
                {
                    objTemp = exp19n14.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19n14 = this[14];
                if (exp19n14 != null)
                {
                    exp19n14.Note = value;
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
                // Note16 reads slot 15 and yields null for an empty slot.
                SurveyFieldNoteExp exp19o15 = this[15];
                if (exp19o15 != null)
                {
                    objTemp = exp19o15.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19o15 = this[15];
                if (exp19o15 != null)
                {
                    exp19o15.Note = value;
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
                SurveyFieldNoteExp exp19p16 = this[16];
                if (exp19p16 != null)
                {
                    objTemp = exp19p16.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19p16 = this[16];
                if (exp19p16 != null)
                {
                    exp19p16.Note = value;
                }
            }
        }

        /// <summary>
        /// Note18 reaches slot 17. Unlike the eighteen-note class, this class has one more property
        /// after it.
        /// </summary>
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note18
        {
            get
            {
                SurveyProperty objTemp = null;
                SurveyFieldNoteExp exp19q17 = this[17];
                if (exp19q17 != null)
                {
                    objTemp = exp19q17.Note;
                }
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19q17 = this[17];
                if (exp19q17 != null)
                {
                    exp19q17.Note = value;
                }
            }
        }

        /// <summary>
        /// Note19 is the property this class adds beyond eighteen notes. It maps to index 18, the
        /// highest slot it reads, so the array needs nineteen entries, indices 0 to 18, to back
        /// every property.
        /// </summary>
        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note19
        {
            get
            {
                SurveyProperty objTemp = null;
                // this[18] is the last index read. With an array shorter than nineteen entries,
                // the result depends on the base indexer.
                SurveyFieldNoteExp exp19r18 = this[18];
                if (exp19r18 != null)
                {
                    objTemp = exp19r18.Note;
                }
                // A missing nineteenth slot shows here as a null Note19.
                return objTemp;
            }
            set
            {
                SurveyFieldNoteExp exp19r18 = this[18];
                // The final setter keeps the same null guard, so assigning Note19 without a slot
                // 18 object changes nothing.
                if (exp19r18 != null)
                {
                    exp19r18.Note = value;
                }
            }
        }

    }
}
