/*
 * Gives a property-grid view over an array of SurveyFieldNoteExp elements through three subclasses
 * of SurveyFieldNoteExpBase, which expose 13, 14 and 15 note slots. Each constructor hands the
 * array to the base class. Every NoteN property reads or writes the Note of the element that the
 * base indexer returns at position N-1. A null element makes the getter return null and the setter
 * do nothing, so a class wider than the data degrades quietly instead of throwing in these
 * accessors. The attributes on each property attach a localized description key, a display
 * position and an editor, for whatever component reflects over these properties.
 */
using System.ComponentModel;
using Autodesk.Gis.Map.Survey.Resource.UIString;
using Autodesk.Gis.Map.Utilities;
namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Summary description for SurveyFieldNoteExpBase13.
    /// </summary>
    internal class SurveyFieldNoteExpBase13 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array straight to the SurveyFieldNoteExpBase constructor; this class keeps no
        /// copy and no state of its own. Every Note property below reaches its data only through
        /// the inherited indexer, so the array given here is the one all thirteen properties read
        /// and write.
        /// </summary>
        public SurveyFieldNoteExpBase13(SurveyFieldNoteExp[] a) : base (a) { }

        /// <summary>
        /// All note properties in this file share the resource key "SurveyFieldNoteDesc", so every
        /// slot shows the same localized description, and only the property name tells the slots
        /// apart.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // The getter starts from null and replaces it only when the indexer yields an element.
            // A null result therefore has two possible causes, no element at index 0 or an element
            // whose Note is itself null, and callers cannot tell these apart from this property
            // alone.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[0]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            // When the indexer yields null the assigned value is discarded with no exception or
            // signal. An edit made in the grid against a missing slot is lost silently, and the
            // next read still returns null.
            set { SurveyFieldNoteExp pIndex = this[0]; if (pIndex != null) { pIndex.Note = value; } }
        }

        /// <summary>
        /// PropertyOrder takes the zero-based slot number, one less than the digit in the property
        /// name. Note2 therefore carries 1 and reads element 1, and this offset holds for every
        /// property in the file.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            // The index here has to stay equal to the PropertyOrder value above, which is 1. If a
            // copied block keeps an old index, two properties would read the same element and one
            // slot would be unreachable.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[1]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[1]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            // Worked case: Note3 reads this[2]. In an array of at least three elements whose third
            // element is present, it returns that element's Note; if the indexer yields null
            // instead, the result is null.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[2]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[2]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[3]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            // As in every setter here, the indexer is called again instead of reusing a value from
            // a previous get, so the write always goes to the element the indexer currently
            // returns at position 3.
            set { SurveyFieldNoteExp pIndex = this[3]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            // Slot five, index 4, follows the same null-guarded read as the slots before it.
            // Nothing is cached between calls, so each read reflects the element's current Note.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[4]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[4]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[5]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[5]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            // Index 6 serves Note7. The getter and setter never check the array length themselves;
            // how an index beyond the data is handled depends entirely on the inherited indexer.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[6]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[6]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[7]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[7]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[8]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[8]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            // Note10 reads index 9. From here on the property suffix has two digits while the
            // index stays one less, so a quick visual match of name against index is easy to get
            // wrong when editing.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[9]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[9]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[10]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[10]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(11)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            // Index 11 serves Note12, the next-to-last slot of this class.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[11]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[11]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(12)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            // Note13 at index 12 is the last slot of this class, so this type can expose at most
            // thirteen notes. An array with more elements still has its extra entries reachable
            // through the base indexer, but no property here shows them.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[12]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            // Writes to the final slot follow the same silent-skip rule on a null element as every
            // other setter in the file.
            set { SurveyFieldNoteExp pIndex = this[12]; if (pIndex != null) { pIndex.Note = value; } }
        }
    }
    /// <summary>
    /// Summary description for SurveyFieldNoteExpBase14.
    /// </summary>
    internal class SurveyFieldNoteExpBase14 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Same pattern as the thirteen-slot class, but with one more property. Whichever caller
        /// builds these objects decides which class fits a given array; nothing in this file picks
        /// the width.
        /// </summary>
        public SurveyFieldNoteExpBase14(SurveyFieldNoteExp[] a) : base(a) { }

        /// <summary>
        /// The three attributes are repeated on every property of this class as well. Changing the
        /// description key, order scheme or editor for one class without doing the same in the
        /// others would make slots in the different widths behave differently in the grid.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // Reads element 0 through the inherited indexer, exactly as Note1 does in the other
            // two classes, so the first slot maps to the same position at every width.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[0]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            // A null element at index 0 makes this assignment a no-op, with the value dropped.
            set { SurveyFieldNoteExp pIndex = this[0]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[1]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[1]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[2]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[2]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[3]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[3]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[4]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[4]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            // Note6 reads index 5, consistent with PropertyOrder(5) just above it.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[5]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[5]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[6]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[6]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[7]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[7]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[8]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[8]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[9]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[9]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            // Note11 reads index 10. The getter returns whatever Note object the element holds,
            // with no wrapping or conversion in between.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[10]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[10]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(11)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[11]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[11]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(12)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[12]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[12]; if (pIndex != null) { pIndex.Note = value; } }
        }

        /// <summary>
        /// This block and the one for Note13 above are the only properties beyond the thirteen-slot
        /// class. PropertyOrder(13) places Note14 after Note13.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(13)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note14
        {
            // Index 13 is the last position this fourteen-slot class reads. Like every getter
            // here, it returns null whenever the indexer gives back no element.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[13]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            // Writing Note14 changes only element 13; the other slots are left untouched.
            set { SurveyFieldNoteExp pIndex = this[13]; if (pIndex != null) { pIndex.Note = value; } }
        }
    }
    /// <summary>
    /// Summary description for SurveyFieldNoteExpBase15.
    /// </summary>
    internal class SurveyFieldNoteExpBase15 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The widest of the three classes. Its constructor again forwards the array to the base
        /// unchanged.
        /// </summary>
        public SurveyFieldNoteExpBase15(SurveyFieldNoteExp[] a) : base(a) { }

        /// <summary>
        /// Slot numbering restarts at zero in every class, so Note1 always carries PropertyOrder(0)
        /// regardless of how many slots the class exposes.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // Reads element 0, giving the fifteen-slot class the same mapping for Note1 as the
            // narrower classes.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[0]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            // Null-guarded write to index 0; an absent element leaves nothing changed.
            set { SurveyFieldNoteExp pIndex = this[0]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[1]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[1]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[2]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[2]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[3]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[3]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[4]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[4]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[5]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[5]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            // Note7 reads index 6, in step with PropertyOrder(6).
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[6]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[6]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[7]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[7]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[8]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[8]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[9]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[9]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[10]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[10]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(11)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            // Note12 reads index 11.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[11]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[11]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(12)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[12]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[12]; if (pIndex != null) { pIndex.Note = value; } }
        }

        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(13)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note14
        {
            // Index 13, the same mapping that Note14 has in the fourteen-slot class.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[13]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            set { SurveyFieldNoteExp pIndex = this[13]; if (pIndex != null) { pIndex.Note = value; } }
        }

        /// <summary>
        /// Note15 exists only in this class. Its PropertyOrder(14) puts it after every other slot.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(14)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note15
        {
            // Index 14 is the highest position any property in this file reads, so fifteen notes
            // is the largest count these classes can show. Worked case: with a fifteen-element
            // array whose last element is present, this returns that element's Note.
            get { SurveyProperty noteIndexProp = null; SurveyFieldNoteExp pIndex = this[14]; if (pIndex != null) { noteIndexProp = pIndex.Note; } return (noteIndexProp); }
            // The last setter follows the same rule as all the others. It assigns only when the
            // indexer yields an element at index 14 and otherwise discards the value with no
            // error.
            set { SurveyFieldNoteExp pIndex = this[14]; if (pIndex != null) { pIndex.Note = value; } }
        }
    }
}
