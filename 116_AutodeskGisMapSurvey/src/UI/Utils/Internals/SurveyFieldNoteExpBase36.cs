/*
 * Presents a set of survey field notes as thirty-six separately named properties, Note1 through
 * Note36, each bound to one fixed zero-based slot of the field-note array held by the base class.
 * Every getter and setter goes through the base indexer, reaches the slot's Note, and treats a
 * null slot as empty: reads yield null and writes are dropped. The attributes on each property
 * carry an order value, a shared description key and an editor type, which is the metadata a
 * property grid consults when listing and editing the notes. No state lives here; all data stays
 * with the array given to the constructor.
 */
using System.ComponentModel;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Adds only accessors to the base; slot indexes 0 through 35 are hard-coded, one per property,
    /// so any array element past index 35 has no property here.
    /// </summary>
    class SurveyFieldNoteExpBase36 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The array goes straight to the base, which serves it through this[int]; no length or
        /// null check happens here, and the accessors below guard only against a null result from
        /// the indexer.
        /// </summary>
        public SurveyFieldNoteExpBase36(SurveyFieldNoteExp[] fieldNotes) : base(fieldNotes) { }

        /// <summary>
        /// All thirty-six properties carry the same three attributes; only the PropertyOrder value
        /// changes, and it always equals the index the accessors use, so Note1 has order 0 and
        /// reaches slot 0.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // A null slot reads as null rather than throwing; the indexer is called afresh on
            // every read, so the value follows the slot's current contents.
            get { var fn = this[0]; return fn == null ? null: fn.Note; }
            // Writing to a null slot is silently ignored, so an edit to a missing note is lost
            // without any error; the setter looks the slot up again instead of reusing an earlier
            // read.
            set { var fn = this[0]; if (fn != null) fn.Note = value; }
        }

        /// <summary>
        /// The second argument of Editor names UITypeEditor as the editor base type, so
        /// StringCollectionEditor is the editor offered for this value, as for every note.
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            // For example, reading Note2 while slot 1 holds a field note returns that note's Note;
            // while slot 1 is null it returns null.
            get { var fn = this[1]; return fn == null ? null: fn.Note; }
            set { var fn = this[1]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            // Name suffix minus one gives the slot: Note3 maps to index 2.
            get { var fn = this[2]; return fn == null ? null: fn.Note; }
            set { var fn = this[2]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            // Order 3 and slot 3 agree, keeping listing position tied to storage position.
            get { var fn = this[3]; return fn == null ? null: fn.Note; }
            set { var fn = this[3]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            // Renumbering a property means changing its order value and both accessor indexes
            // together; if getter and setter indexes differ, a grid would show one note but write
            // another.
            get { var fn = this[4]; return fn == null ? null: fn.Note; }
            set { var fn = this[4]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            get { var fn = this[5]; return fn == null ? null: fn.Note; }
            // The same null guard applies here: with slot 5 empty, assigning Note6 changes
            // nothing.
            set { var fn = this[5]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            // Slot 6 is reached only through this property; no other member here touches index 6.
            get { var fn = this[6]; return fn == null ? null: fn.Note; }
            set { var fn = this[6]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            // Note8 sits at order 7 and slot 7, the same off-by-one naming as every other note.
            get { var fn = this[7]; return fn == null ? null: fn.Note; }
            set { var fn = this[7]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            // Getter and setter each call this[8] once per access, never caching the field note.
            get { var fn = this[8]; return fn == null ? null: fn.Note; }
            set { var fn = this[8]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            // Note10 is the tenth property yet reads slot 9, because names count from 1 while
            // indexes count from 0.
            get { var fn = this[9]; return fn == null ? null: fn.Note; }
            // Assigning null here still goes through when slot 9 exists, since only the slot is
            // checked, not the incoming value.
            set { var fn = this[9]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            // Order 10 places Note11 after Note10 even though a plain text sort of the names would
            // put it before Note2.
            get { var fn = this[10]; return fn == null ? null: fn.Note; }
            set { var fn = this[10]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            // Same shared description key as the others; only the name and order tell these
            // properties apart.
            get { var fn = this[11]; return fn == null ? null: fn.Note; }
            set { var fn = this[11]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            // Slot 12, order 12: the pattern holds unchanged.
            get { var fn = this[12]; return fn == null ? null: fn.Note; }
            set { var fn = this[12]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note14
        {
            // Reads of slot 13 return null whenever the indexer returns null for it.
            get { var fn = this[13]; return fn == null ? null: fn.Note; }
            set { var fn = this[13]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note15
        {
            // Slot 14 writes are dropped when its field note is missing.
            get { var fn = this[14]; return fn == null ? null: fn.Note; }
            set { var fn = this[14]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note16
        {
            // Note16 reaches index 15 on every get and set.
            get { var fn = this[15]; return fn == null ? null: fn.Note; }
            set { var fn = this[15]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note17
        {
            // Index 16 here matches order 16 above, as required for the pairing to hold.
            get { var fn = this[16]; return fn == null ? null: fn.Note; }
            set { var fn = this[16]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note18
        {
            // Slot 17 follows the same null rule as every other slot.
            get { var fn = this[17]; return fn == null ? null: fn.Note; }
            set { var fn = this[17]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note19
        {
            // Note19 maps to slot 18, following the suffix-minus-one rule.
            get { var fn = this[18]; return fn == null ? null: fn.Note; }
            set { var fn = this[18]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(19)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note20
        {
            // Note20 reads index 19; the twentieth slot of the array.
            get { var fn = this[19]; return fn == null ? null: fn.Note; }
            set { var fn = this[19]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(20)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note21
        {
            // Order 20 and slot 20 line up.
            get { var fn = this[20]; return fn == null ? null: fn.Note; }
            set { var fn = this[20]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(21)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note22
        {
            // Slot 21 is handled exactly as slot 0 is.
            get { var fn = this[21]; return fn == null ? null: fn.Note; }
            set { var fn = this[21]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(22)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note23
        {
            // Note23 maps to index 22.
            get { var fn = this[22]; return fn == null ? null: fn.Note; }
            set { var fn = this[22]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note24
        {
            // A null at index 23 makes Note24 read as null.
            get { var fn = this[23]; return fn == null ? null: fn.Note; }
            set { var fn = this[23]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note25
        {
            // Slot 24 reads the current field note each time.
            get { var fn = this[24]; return fn == null ? null: fn.Note; }
            set { var fn = this[24]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(25)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note26
        {
            // Note26 maps to index 25.
            get { var fn = this[25]; return fn == null ? null: fn.Note; }
            set { var fn = this[25]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(26)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note27
        {
            // Slot 26 is written only when its field note exists.
            get { var fn = this[26]; return fn == null ? null: fn.Note; }
            set { var fn = this[26]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(27)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note28
        {
            // Note28 reads index 27.
            get { var fn = this[27]; return fn == null ? null: fn.Note; }
            set { var fn = this[27]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(28)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note29
        {
            // Order 28 and slot 28 agree.
            get { var fn = this[28]; return fn == null ? null: fn.Note; }
            set { var fn = this[28]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(29)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note30
        {
            // Note30 maps to index 29.
            get { var fn = this[29]; return fn == null ? null: fn.Note; }
            set { var fn = this[29]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(30)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note31
        {
            // Slot 30 follows the same null guard.
            get { var fn = this[30]; return fn == null ? null: fn.Note; }
            set { var fn = this[30]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(31)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note32
        {
            // Note32 reads index 31.
            get { var fn = this[31]; return fn == null ? null: fn.Note; }
            set { var fn = this[31]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(32)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note33
        {
            // Note33 maps to slot 32.
            get { var fn = this[32]; return fn == null ? null: fn.Note; }
            set { var fn = this[32]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(33)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note34
        {
            // Slot 33 is written only through this setter.
            get { var fn = this[33]; return fn == null ? null: fn.Note; }
            set { var fn = this[33]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(34)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note35
        {
            // Note35 reaches index 34.
            get { var fn = this[34]; return fn == null ? null: fn.Note; }
            set { var fn = this[34]; if (fn != null) fn.Note = value; }
        }

        [PropertyOrder(35)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note36
        {
            // Note36 is the last accessor and reaches index 35, the highest slot exposed; order 35
            // keeps it at the end of the list.
            get { var fn = this[35]; return fn == null ? null: fn.Note; }
            // As everywhere above, a missing field note in slot 35 turns this assignment into a
            // no-op.
            set { var fn = this[35]; if (fn != null) fn.Note = value; }
        }

    }
}
