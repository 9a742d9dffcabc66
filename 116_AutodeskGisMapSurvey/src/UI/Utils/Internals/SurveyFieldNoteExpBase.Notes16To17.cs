/*
 * Wraps an array of SurveyFieldNoteExp objects, which goes to the SurveyFieldNoteExpBase
 * constructor, and exposes the Note of each element as its own numbered SurveyProperty so that a
 * property grid can show and edit the notes one row at a time. The two classes differ only in how
 * many such properties they declare: sixteen in the first and seventeen in the second. Each
 * property goes through the base-class indexer with a zero-based slot one less than its numeral,
 * and it reads or writes that expression's Note. When the indexer yields null, the getter returns
 * null and the setter does nothing, so no accessor here throws for a missing expression. Neither
 * class keeps any state beyond what the base holds, so every read and write happens on the
 * expression objects themselves.
 */
using System.ComponentModel;
using System.Xml.Serialization;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.UtilityServices;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Offers sixteen note rows, Note1 through Note16, covering indexer slots 0 through 15; this
    /// class never asks the indexer for a slot above 15.
    /// </summary>
    internal class SurveyFieldNoteExpBase16 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Does no work of its own and checks no length: whatever array arrives, including one
        /// shorter than sixteen, goes to the base constructor, and every property below depends on
        /// the base indexer to map a slot number to an element of it.
        /// </summary>
        public SurveyFieldNoteExpBase16(SurveyFieldNoteExp[] expr)
            : base(expr)
        {

        }
        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // Reads slot 0, which matches the PropertyOrder value of 0 above; in every property of
            // both classes the numeral in the name is the slot plus one.
            get
            {
                // The element comes through the base indexer rather than a field of this class, so
                // the base class decides which expression a slot number refers to.
                SurveyFieldNoteExp noteExpr = this[0];
                // Starting from null gives the getter its result for the case where no expression
                // exists at slot 0.
                SurveyProperty note = null;
                // Guards the dereference: without this test, a missing element at slot 0 would
                // raise NullReferenceException when Note is read.
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                // Returns either the expression's Note or null; a caller cannot tell from a null
                // whether the expression was missing or its Note was itself null.
                return note;
            }
            // Looks the element up again rather than reusing the getter's result, because the two
            // accessors run as separate calls with no state kept in between.
            set
            {
                // Uses the same slot 0 as the getter, so the value that is shown and the value
                // that is saved belong to one expression.
                SurveyFieldNoteExp noteExpr = this[0];
                // A missing element makes the assignment a silent no-op: the value is dropped and
                // no exception is raised, so the caller cannot detect from here that nothing was
                // stored.
                if (noteExpr != null)
                {
                    // Assigns onto the SurveyFieldNoteExp object returned by the indexer, not onto
                    // this wrapper; a null value is passed through unchanged.
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            // Note2 reads slot 1 and carries PropertyOrder 1; the slot and the PropertyOrder value
            // are equal for every property here, so renumbering one means renumbering the other to
            // keep that pairing.
            get
            {
                SurveyFieldNoteExp noteExpr = this[1];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Assigning Note2 changes only the expression at slot 1; the other slots and the other
            // Note properties are not consulted.
            set
            {
                SurveyFieldNoteExp noteExpr = this[1];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            // Note3 reads slot 2; the getter only reads, so repeated reads leave the expression at
            // that slot as it was.
            get
            {
                SurveyFieldNoteExp noteExpr = this[2];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Nothing compares the incoming value with the current one, so assigning Note3 its
            // present value still performs the write at slot 2.
            set
            {
                SurveyFieldNoteExp noteExpr = this[2];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            // Note4 maps to slot 3. The Editor attribute, which every note property shares, names
            // StringCollectionEditor as the UITypeEditor that a property grid uses to edit this
            // value.
            get
            {
                SurveyFieldNoteExp noteExpr = this[3];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // The write for Note4 reaches slot 3 only after the null test passes, in the order
            // that every setter keeps: look up, test, then assign.
            set
            {
                SurveyFieldNoteExp noteExpr = this[3];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            // Note5 reads slot 4: with PropertyOrder 4 it is the fifth row, and its numeral 5 is
            // the slot 4 plus one.
            get
            {
                SurveyFieldNoteExp noteExpr = this[4];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // As at any slot, an absent expression at slot 4 makes this setter return without
            // storing the value.
            set
            {
                SurveyFieldNoteExp noteExpr = this[4];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            // Note6 reads slot 5. Every note property passes the same key "SurveyFieldNoteDesc" to
            // GlobalizedDescription, so they share one description instead of having one per slot.
            get
            {
                SurveyFieldNoteExp noteExpr = this[5];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Writing Note6 never creates an expression at slot 5; it can only update an
            // expression that the base already supplies.
            set
            {
                SurveyFieldNoteExp noteExpr = this[5];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            // Note7 reads slot 6 and returns whatever that expression's Note getter returns,
            // unchanged.
            get
            {
                SurveyFieldNoteExp noteExpr = this[6];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Setting Note7 targets slot 6, and the value goes unaltered to that expression's Note
            // setter.
            set
            {
                SurveyFieldNoteExp noteExpr = this[6];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            // Note8 reads slot 7, the midpoint of the sixteen slots this class covers.
            get
            {
                SurveyFieldNoteExp noteExpr = this[7];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Slot 7 is written only when an expression is present there; otherwise the assignment
            // to Note8 has no effect.
            set
            {
                SurveyFieldNoteExp noteExpr = this[7];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            // Note9 reads slot 8; reading it never changes which expression sits at that slot.
            get
            {
                SurveyFieldNoteExp noteExpr = this[8];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // The index in this setter mirrors the getter's slot 8; if the two indices differed,
            // Note9 would show one note and save into another.
            set
            {
                SurveyFieldNoteExp noteExpr = this[8];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            // Note10 reads slot 9; from here on the numeral has two digits, while the slot still
            // equals the numeral minus one.
            get
            {
                SurveyFieldNoteExp noteExpr = this[9];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Writes to Note10 go to slot 9, the same slot its getter reads.
            set
            {
                SurveyFieldNoteExp noteExpr = this[9];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            // Note11 reads slot 10 and carries PropertyOrder 10, keeping the slot and the order
            // equal.
            get
            {
                SurveyFieldNoteExp noteExpr = this[10];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Assigning Note11 replaces the Note on the expression at slot 10 and leaves the
            // expression object itself in place.
            set
            {
                SurveyFieldNoteExp noteExpr = this[10];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            // Note12 reads slot 11 and returns null when the indexer gives nothing there.
            get
            {
                SurveyFieldNoteExp noteExpr = this[11];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // When slot 11 has no expression, the value given to Note12 is discarded.
            set
            {
                SurveyFieldNoteExp noteExpr = this[11];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            // Note13 reads slot 12, with PropertyOrder 12.
            get
            {
                SurveyFieldNoteExp noteExpr = this[12];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Note13's setter writes slot 12, the same slot as its getter.
            set
            {
                SurveyFieldNoteExp noteExpr = this[12];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note14
        {
            // Note14 reads slot 13.
            get
            {
                SurveyFieldNoteExp noteExpr = this[13];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Slot 13 is updated only when the indexer returns an expression for it.
            set
            {
                SurveyFieldNoteExp noteExpr = this[13];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note15
        {
            // Note15 reads slot 14, next to last in this class.
            get
            {
                SurveyFieldNoteExp noteExpr = this[14];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Note15 writes slot 14 using the same lookup, test and assign steps as the others.
            set
            {
                SurveyFieldNoteExp noteExpr = this[14];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note16
        {
            // Note16 reads slot 15, the highest slot this class asks the indexer for, and it comes
            // last by PropertyOrder.
            get
            {
                SurveyFieldNoteExp noteExpr = this[15];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Setting Note16 writes slot 15; nothing in this class reads or writes beyond that
            // slot.
            set
            {
                SurveyFieldNoteExp noteExpr = this[15];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }
    }

    /// <summary>
    /// Follows the same pattern with seventeen properties: Note1 to Note16 match the class above
    /// slot for slot, and Note17 adds slot 16. Any change to the shared accessor pattern has to be
    /// repeated in both classes to keep them in step.
    /// </summary>
    internal class SurveyFieldNoteExpBase17 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Hands the array to the base just as the sixteen-note constructor does; only the number
        /// of declared properties sets this class apart.
        /// </summary>
        public SurveyFieldNoteExpBase17(SurveyFieldNoteExp[] expr)
            : base(expr)
        {

        }
        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // Note1 here reads slot 0 exactly as in the sixteen-note class and returns null when
            // the base indexer gives no expression.
            get
            {
                SurveyFieldNoteExp noteExpr = this[0];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Keeps the same look-up, test and assign order, so an assignment with no expression
            // at slot 0 is ignored.
            set
            {
                SurveyFieldNoteExp noteExpr = this[0];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyFieldNoteExp noteExpr = this[1];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[1];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            // Note3 reads slot 2, so the slot is again the numeral minus one.
            get
            {
                SurveyFieldNoteExp noteExpr = this[2];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[2];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            // Note4 reads slot 3 with PropertyOrder 3.
            get
            {
                SurveyFieldNoteExp noteExpr = this[3];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[3];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyFieldNoteExp noteExpr = this[4];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[4];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            // Note6 reads slot 5 and shares its description key and editor with every other note
            // property.
            get
            {
                SurveyFieldNoteExp noteExpr = this[5];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[5];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            get
            {
                SurveyFieldNoteExp noteExpr = this[6];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[6];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            // Note8 reads slot 7; the getter returns null rather than throwing when nothing is
            // there.
            get
            {
                SurveyFieldNoteExp noteExpr = this[7];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[7];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            get
            {
                SurveyFieldNoteExp noteExpr = this[8];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[8];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            // Note10 reads slot 9.
            get
            {
                SurveyFieldNoteExp noteExpr = this[9];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[9];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            get
            {
                SurveyFieldNoteExp noteExpr = this[10];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[10];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            // Note12 reads slot 11.
            get
            {
                SurveyFieldNoteExp noteExpr = this[11];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[11];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            get
            {
                SurveyFieldNoteExp noteExpr = this[12];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[12];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note14
        {
            // Note14 reads slot 13.
            get
            {
                SurveyFieldNoteExp noteExpr = this[13];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[13];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note15
        {
            get
            {
                SurveyFieldNoteExp noteExpr = this[14];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            set
            {
                SurveyFieldNoteExp noteExpr = this[14];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note16
        {
            // Note16 reads slot 15; unlike in the sixteen-note class, it is not the last row here,
            // because Note17 follows it.
            get
            {
                SurveyFieldNoteExp noteExpr = this[15];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                return note;
            }
            // Writes for Note16 go to slot 15 only when an expression exists there.
            set
            {
                SurveyFieldNoteExp noteExpr = this[15];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Messages of field note
        /// </summary>
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note17
        {
            // Note17 is the extra row this class adds, reading slot 16 with PropertyOrder 16, the
            // highest of both classes.
            get
            {
                // This getter does not look at any array length; it relies entirely on what the
                // indexer returns for slot 16.
                SurveyFieldNoteExp noteExpr = this[16];
                SurveyProperty note = null;
                if (noteExpr != null)
                {
                    note = noteExpr.Note;
                }
                // Returns null for Note17 when slot 16 has no expression, just as the other
                // sixteen properties do for their slots.
                return note;
            }
            set
            {
                // Note17's setter writes slot 16 and is the only accessor in either class that
                // touches that slot.
                SurveyFieldNoteExp noteExpr = this[16];
                if (noteExpr != null)
                {
                    noteExpr.Note = value;
                }
            }
        }
    }
}
