/*
 * Gives a list of SurveyFieldNoteExp objects a fixed set of thirty-five named properties, Note1
 * through Note35, so each slot's Note can be shown and edited on its own through component-model
 * tools such as a property grid. The array given to the constructor goes straight to the base
 * class, and every property reaches its slot only through the base indexer, with NoteN using
 * this[N-1]. All getters and setters share one rule: a null slot reads as null and ignores writes.
 * The attributes set the display order, a description key and the editor tools open for each
 * value.
 */
using System.ComponentModel;
using System.Drawing.Design;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Holds no state of its own. Every value it shows or changes belongs to the object the base
    /// indexer returns for a slot. Each property repeats one pattern, so any change to that pattern
    /// has to be made in all thirty-five to keep them consistent.
    /// </summary>
    internal class SurveyFieldNoteExpBase35 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array unchanged to the base constructor and adds nothing. The base decides
        /// how the array is kept and what this[i] returns. Properties whose slot yields null simply
        /// read as null.
        /// </summary>
        public SurveyFieldNoteExpBase35(SurveyFieldNoteExp[] expressions) : base(expressions)
        {
        }

        #region Properties

        /// <summary>
        /// PropertyOrder takes the zero-based slot index, so Note1 is ordered 0 and NoteN is
        /// ordered N-1. Keeping the order number equal to the indexer index lets tools list the
        /// notes in slot order. Every property here uses the same description key and the same
        /// StringCollectionEditor, registered as the UITypeEditor, so the entries differ only in
        /// name, order and slot.
        /// </summary>
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note1
        {
            // Reads slot 0 once into a local, so the null test and the Note read use the same
            // object. A null slot returns null instead of throwing a NullReferenceException on
            // exp.Note.
            get { SurveyFieldNoteExp exp = this[0]; return (exp == null) ? null : exp.Note; }
            // Assigns only when slot 0 holds an object. With a null slot the value is dropped
            // without any error, and a later get still returns null.
            set { SurveyFieldNoteExp exp = this[0]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Second slot, with order 1 and index 1. A property for another slot needs both numbers
        /// raised together; for example, a Note36 would need PropertyOrder(35) and this[35].
        /// </summary>
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            // Same lookup as Note1, shifted to index 1. A null slot gives null.
            get { SurveyFieldNoteExp exp = this[1]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[1]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Third slot, with order 2 and index 2. The pattern is name number minus one for both the
        /// order and the index.
        /// </summary>
        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get { SurveyFieldNoteExp exp = this[2]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[2]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get { SurveyFieldNoteExp exp = this[3]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[3]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Fifth slot, with order 4 and index 4, as in the worked rule: Note5 gives 5 - 1 = 4.
        /// </summary>
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note5
        {
            get { SurveyFieldNoteExp exp = this[4]; return (exp == null) ? null : exp.Note; }
            // Ignores the write when slot 4 is null, matching every other setter here.
            set { SurveyFieldNoteExp exp = this[4]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note6
        {
            get { SurveyFieldNoteExp exp = this[5]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[5]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note7
        {
            get { SurveyFieldNoteExp exp = this[6]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[6]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note8
        {
            get { SurveyFieldNoteExp exp = this[7]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[7]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note9
        {
            get { SurveyFieldNoteExp exp = this[8]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[8]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// From here on the name has two digits, but the rule is unchanged: Note10 uses order 9 and
        /// this[9], not 10.
        /// </summary>
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note10
        {
            get { SurveyFieldNoteExp exp = this[9]; return (exp == null) ? null : exp.Note; }
            // Writes through to the object in slot 9 only when the indexer returns one.
            set { SurveyFieldNoteExp exp = this[9]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note11
        {
            get { SurveyFieldNoteExp exp = this[10]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[10]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note12
        {
            get { SurveyFieldNoteExp exp = this[11]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[11]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note13
        {
            get { SurveyFieldNoteExp exp = this[12]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[12]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note14
        {
            get { SurveyFieldNoteExp exp = this[13]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[13]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Fifteenth slot, with order 14 and index 14.
        /// </summary>
        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note15
        {
            get { SurveyFieldNoteExp exp = this[14]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[14]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note16
        {
            get { SurveyFieldNoteExp exp = this[15]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[15]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note17
        {
            get { SurveyFieldNoteExp exp = this[16]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[16]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note18
        {
            get { SurveyFieldNoteExp exp = this[17]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[17]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note19
        {
            get { SurveyFieldNoteExp exp = this[18]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[18]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Twentieth slot, with order 19 and index 19. A typo that pointed two properties at the
        /// same index would make them show and edit one shared value.
        /// </summary>
        [PropertyOrder(19)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note20
        {
            get { SurveyFieldNoteExp exp = this[19]; return (exp == null) ? null : exp.Note; }
            // Assigns Note on slot 19 when present; otherwise the assignment is silently skipped.
            set { SurveyFieldNoteExp exp = this[19]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(20)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note21
        {
            get { SurveyFieldNoteExp exp = this[20]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[20]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(21)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note22
        {
            get { SurveyFieldNoteExp exp = this[21]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[21]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(22)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note23
        {
            get { SurveyFieldNoteExp exp = this[22]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[22]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note24
        {
            get { SurveyFieldNoteExp exp = this[23]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[23]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Twenty-fifth slot, with order 24 and index 24.
        /// </summary>
        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note25
        {
            get { SurveyFieldNoteExp exp = this[24]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[24]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(25)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note26
        {
            get { SurveyFieldNoteExp exp = this[25]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[25]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(26)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note27
        {
            get { SurveyFieldNoteExp exp = this[26]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[26]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(27)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note28
        {
            get { SurveyFieldNoteExp exp = this[27]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[27]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(28)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note29
        {
            get { SurveyFieldNoteExp exp = this[28]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[28]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Thirtieth slot, with order 29 and index 29.
        /// </summary>
        [PropertyOrder(29)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note30
        {
            get { SurveyFieldNoteExp exp = this[29]; return (exp == null) ? null : exp.Note; }
            // Like every other setter, it reports nothing when the slot is null, so callers cannot
            // tell a skipped write from a stored one by the return.
            set { SurveyFieldNoteExp exp = this[29]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(30)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note31
        {
            get { SurveyFieldNoteExp exp = this[30]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[30]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(31)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note32
        {
            get { SurveyFieldNoteExp exp = this[31]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[31]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(32)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note33
        {
            get { SurveyFieldNoteExp exp = this[32]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[32]; if (exp != null) exp.Note = value; }
        }

        [PropertyOrder(33)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note34
        {
            get { SurveyFieldNoteExp exp = this[33]; return (exp == null) ? null : exp.Note; }
            set { SurveyFieldNoteExp exp = this[33]; if (exp != null) exp.Note = value; }
        }

        /// <summary>
        /// Last slot reachable through this class, with order 34 and index 34. Nothing here reads
        /// or writes any array position past 34, so entries beyond the thirty-fifth are not exposed
        /// as properties.
        /// </summary>
        [PropertyOrder(34)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note35
        {
            // Reads slot 34 once. A null slot yields null, the same as the other thirty-four
            // getters.
            get { SurveyFieldNoteExp exp = this[34]; return (exp == null) ? null : exp.Note; }
            // Assigns the note on slot 34 only when that slot holds an object. Otherwise the value
            // is dropped.
            set { SurveyFieldNoteExp exp = this[34]; if (exp != null) exp.Note = value; }
        }
        #endregion
    }
}
