/*
 * Exposes survey field notes as separately named properties so that a property grid can edit each
 * note on its own. The four classes differ only in how many properties they declare: the class
 * ending in 9 has Note1 to Note9, and the classes ending in 10, 11 and 12 add Note10, Note11 and
 * Note12 in turn. Each constructor passes its SurveyFieldNoteExp array to SurveyFieldNoteExpBase.
 * After that, every NoteK accessor reaches slot K-1 through the inherited indexer and reads or
 * writes that element's Note. A slot for which the indexer yields null reads back as null and
 * ignores writes.
 */
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.Settings;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Nine-note form. Note1 through Note9 cover indexes 0 to 8, so an element at index 9 or above
    /// cannot be reached through this class's named properties.
    /// </summary>
    internal class SurveyFieldNoteExpBase9 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Adds no state of its own. The array goes straight to SurveyFieldNoteExpBase, and the
        /// indexer that every property below uses is inherited from that base rather than declared
        /// here.
        /// </summary>
        public SurveyFieldNoteExpBase9(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        {
        }

        /// <summary>
        /// The Editor attribute is the standard System.ComponentModel hook. When a PropertyGrid
        /// edits Note1, it asks StringCollectionEditor, registered as a UITypeEditor, to do the
        /// editing. PropertyOrder receives the zero-based slot number, which is one below the digit
        /// in the property name.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(0)]
        public SurveyProperty Note1
        {
            get
            {
                // Starts as null, so an empty slot reads back as null instead of failing.
                SurveyProperty t = null;
                // Slot 0 backs Note1. Every accessor in the file follows the rule index = name
                // number minus one. For example, Note1 reads index 0 and Note12 reads index 11.
                SurveyFieldNoteExp durable = this[0];
                // Guards against an empty slot. Without this check, reading Note from a null
                // element would throw NullReferenceException.
                if (durable != null)
                {
                    t = durable.Note;
                }
                // The only two results are the element's Note, which may itself be null, or the
                // null set above. The two cases look the same to the caller.
                return t;
            }
            set
            {
                // The setter looks the slot up again instead of reusing anything from the getter.
                // No reference is kept between calls, so each access sees whatever the indexer
                // returns at that moment.
                SurveyFieldNoteExp durable = this[0];
                // When the slot is empty, the assignment is dropped with no exception and no
                // return value. A caller cannot tell from here whether the write took effect.
                if (durable != null)
                {
                    // The value, null included, is handed to Note unchanged. Nothing in this
                    // accessor validates or copies it.
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(1)]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty t = null;
                // Note2 maps to index 1, and PropertyOrder carries the same number, so the order
                // value and the slot stay in step.
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Writing Note2 on an object built from a one-element array targets index 1. What
                // the indexer does for that index is decided in SurveyFieldNoteExpBase, not here.
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(2)]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty t = null;
                // Index 2 for Note3. When editing, keep this index equal to the PropertyOrder
                // argument, as every other property in the file does.
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Same write-through as Note1's setter, aimed at the third element.
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty t = null;
                // Note4 reads element 3. An empty fourth slot gives null here, the same way Note1
                // does for slot 0.
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // The write reaches the object the indexer returns for slot 3. Any side effects of
                // setting Note belong to SurveyFieldNoteExp.
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(4)]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty t = null;
                // Note5 reads index 4, the middle of the nine slots this class exposes.
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // An empty slot 4 makes this setter a silent no-op.
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5)]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty t = null;
                // Note6 maps to index 5, following the minus-one rule: 6 - 1 = 5.
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // The setter uses the same index as the getter above. If the two indexes differed,
                // a value written to Note6 would not read back from Note6.
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty t = null;
                // Note7 reads the seventh element, at index 6.
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Same null-guarded write as the other setters, aimed at index 6.
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty t = null;
                // Note8 maps to index 7, and PropertyOrder(7) matches it.
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Writes to element 7. An empty slot leaves any stored value untouched because
                // nothing is assigned.
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty t = null;
                // Index 8 is the last slot this class exposes. Note9 is its highest-numbered
                // property.
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Final setter of the nine-note form. It behaves like every earlier setter and has
                // no extra handling for the last slot.
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Ten-note form. Its Note1 to Note9 repeat SurveyFieldNoteExpBase9 accessor for accessor, and
    /// Note10 adds index 9. Every numbered class derives from SurveyFieldNoteExpBase directly
    /// rather than from a smaller sibling, so a change to one accessor has to be repeated in each
    /// class.
    /// </summary>
    internal class SurveyFieldNoteExpBase10 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Same constructor shape as the nine-note form. The array is passed to the base unchanged,
        /// and this class stores nothing itself.
        /// </summary>
        public SurveyFieldNoteExpBase10(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        {
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(0)]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty t = null;
                // Slot 0 again. Each numbered class starts its own Note1 at index 0 rather than
                // continuing from another class.
                SurveyFieldNoteExp durable = this[0];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Null-guarded write identical to SurveyFieldNoteExpBase9.Note1, so both classes
                // treat an empty first slot the same way.
                SurveyFieldNoteExp durable = this[0];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(1)]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(2)]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty t = null;
                // Note3 in this class still reads index 2. The mapping does not depend on how many
                // notes the class declares.
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty t = null;
                // Note4 uses index 3, as it does in the other three classes.
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(4)]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty t = null;
                // Note5 reads index 4. An empty slot still gives null rather than an error.
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5)]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Write for Note6 at index 5. A null value is forwarded to Note as it is.
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty t = null;
                // Note8 uses index 7, and PropertyOrder(7) keeps it in step.
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty t = null;
                // Note9 at index 8, which in this class is no longer the last slot.
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        /// <summary>
        /// The first property not present in the nine-note form. Its attributes match the others,
        /// with PropertyOrder(9), one below the name number 10.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(9)]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty t = null;
                // Note10 is the first two-digit name. Its index is still the name number minus
                // one: 10 - 1 = 9.
                SurveyFieldNoteExp durable = this[9];
                if (durable != null)
                {
                    // Reached only when slot 9 holds an element. The value returned is whatever
                    // Note currently holds there.
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Looks up slot 9 afresh for the write, not the element the getter saw.
                SurveyFieldNoteExp durable = this[9];
                if (durable != null)
                {
                    // The assignment happens only when slot 9 is occupied. Otherwise the value is
                    // discarded with no signal.
                    durable.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Eleven-note form. It declares the same ten accessors as SurveyFieldNoteExpBase10 plus Note11
    /// at index 10.
    /// </summary>
    internal class SurveyFieldNoteExpBase11 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Adds nothing beyond forwarding the array to SurveyFieldNoteExpBase. All eleven
        /// properties depend on the base indexer.
        /// </summary>
        public SurveyFieldNoteExpBase11(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        {
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(0)]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty t = null;
                // Index 0 for Note1. The rule stays the name number minus one: 1 - 1 = 0.
                SurveyFieldNoteExp durable = this[0];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[0];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(1)]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Write for Note2 at index 1. An empty slot makes it a no-op.
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(2)]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(4)]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty t = null;
                // Note5 reads index 4. The getter always returns either that element's Note or
                // null.
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5)]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Write for Note7 at index 6, with the same null guard as every setter in the
                // file.
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(9)]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty t = null;
                // Note10 at index 9, as in the ten-note form.
                SurveyFieldNoteExp durable = this[9];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[9];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        /// <summary>
        /// Note11 exists only in the eleven- and twelve-note forms. Its PropertyOrder(10) is one
        /// below the name number 11.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(10)]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty t = null;
                // Index 10 for Note11: 11 - 1 = 10.
                SurveyFieldNoteExp durable = this[10];
                if (durable != null)
                {
                    // Returns slot 10's Note directly. Nothing is converted or copied on the way
                    // out.
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Separate lookup of slot 10 for the write, as with every setter.
                SurveyFieldNoteExp durable = this[10];
                if (durable != null)
                {
                    // The value is stored only when slot 10 is occupied. With fewer elements, the
                    // outcome depends on what the indexer yields for index 10.
                    durable.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Twelve-note form, the largest in the file. Note1 to Note12 map to indexes 0 to 11.
    /// </summary>
    internal class SurveyFieldNoteExpBase12 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The constructor only forwards the array. The class keeps no count, so nothing here
        /// checks that the array holds twelve elements.
        /// </summary>
        public SurveyFieldNoteExpBase12(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        {
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(0)]
        public SurveyProperty Note1
        {
            get
            {
                SurveyProperty t = null;
                // First slot of the twelve-note form, mapped as in the other classes.
                SurveyFieldNoteExp durable = this[0];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[0];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(1)]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[1];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(2)]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty t = null;
                // Note3 reads index 2. The guard below keeps an empty slot from throwing.
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[2];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[3];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(4)]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty t = null;
                // Note5 at index 4. The getter reads only; it never creates or fills a missing
                // element.
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[4];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5)]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[5];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Write for Note7 at index 6. The empty-slot case is skipped silently.
                SurveyFieldNoteExp durable = this[6];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[7];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty t = null;
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[8];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(9)]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty t = null;
                // Note10 at index 9, the same in each of the three larger forms.
                SurveyFieldNoteExp durable = this[9];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[9];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(10)]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty t = null;
                // Note11 at index 10, unchanged from the eleven-note form.
                SurveyFieldNoteExp durable = this[10];
                if (durable != null)
                {
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                SurveyFieldNoteExp durable = this[10];
                if (durable != null)
                {
                    durable.Note = value;
                }
            }
        }

        /// <summary>
        /// Exists only in this class. PropertyOrder(11) makes it the highest-ordered note property
        /// in the file.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(11)]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty t = null;
                // Index 11 for Note12 (12 - 1 = 11), the largest index any accessor in the file
                // uses.
                SurveyFieldNoteExp durable = this[11];
                if (durable != null)
                {
                    // Reached only for an occupied slot 11. Otherwise the getter returns its
                    // initial null.
                    t = durable.Note;
                }
                return t;
            }
            set
            {
                // Looks up slot 11 again instead of holding the element from an earlier read.
                SurveyFieldNoteExp durable = this[11];
                if (durable != null)
                {
                    // Last write path in the file. It follows the same rule as every other setter:
                    // assign when the slot is occupied, otherwise do nothing.
                    durable.Note = value;
                }
            }
        }
    }
}
