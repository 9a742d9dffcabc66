/*
 * Exposes up to 34 survey field notes as separately named properties so that a property-grid style
 * UI can list and edit each note's SurveyProperty on its own row. The array given to the
 * constructor goes to the base class, and every NoteN property reaches its note through the base
 * indexer at position N-1, reading or writing that element's Note. The class holds no fields of
 * its own, so every get and set sees the base state as it is at call time. Whenever the indexer
 * yields null for a slot, the getter returns null and the setter does nothing, so empty slots
 * never raise an error here.
 */
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.ComponentModel;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.PropertyDefinition;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
	/// Defines and manages Survey field note
	/// </summary>
    [StructLayout(LayoutKind.Auto, 
                 CharSet = CharSet.Auto)]
    internal class SurveyFieldNoteExpBase34 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The array is handed straight to the base constructor. This class adds no state, so every
        /// value shown or edited later comes from whatever the base indexer returns at that moment,
        /// not from a snapshot taken here.
        /// </summary>
        public SurveyFieldNoteExpBase34(SurveyFieldNoteExp[] fieldNotes)
            : base(fieldNotes)
        { }
        
        /// <summary>
        /// Display position 0 comes first in the list. The Editor attribute makes a host that
        /// honours System.ComponentModel editors open StringCollectionEditor as the UITypeEditor
        /// for this value. The description key SurveyFieldNoteDesc is the same on all 34
        /// properties, so every row shows one shared description.
        /// </summary>
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            get
            {
              // Note1 is bound to index 0, so each property number is one above its slot index;
              // for example, Note10 uses this[9]. Keep that offset if properties are added or
              // renumbered.
              SurveyFieldNoteExp fieldNote = this[0];
              // A null slot reads as null instead of dereferencing, so the grid shows an empty
              // value for a note the holder does not have.
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[0];
              // A write to a null slot is dropped silently: no note is created and nothing is
              // reported, so the caller cannot tell from the setter whether the value was stored.
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Display position 1 maps to index 1, the second note, with the same null handling as
        /// Note1.
        /// </summary>
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[1];
              // Only the Note member of the element is exposed; the other members of
              // SurveyFieldNoteExp are not reachable through this property.
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[1];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 2 and index 2 line up, giving the third note; the attribute set is identical
        /// apart from the order number.
        /// </summary>
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[2];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[2];
              // The assignment replaces the Note reference held by the element, so the change goes
              // to the shared note object rather than to anything kept in this class.
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 3 and index 3 give the fourth note, with null-tolerant reads and writes.
        /// </summary>
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[3];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[3];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 4 and index 4 give the fifth note; PropertyOrder and the index are always
        /// equal, which keeps the grid rows in slot order.
        /// </summary>
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[4];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[4];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 5 and index 5 give the sixth note.
        /// </summary>
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[5];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[5];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 6 and index 6 give the seventh note; a null slot shows as empty and ignores
        /// edits.
        /// </summary>
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[6];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[6];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 7 and index 7 give the eighth note.
        /// </summary>
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[7];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[7];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 8 and index 8 give the ninth note.
        /// </summary>
        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[8];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[8];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Note10 reads index 9, which shows the one-off numbering: the property suffix is the note
        /// count, and the index is zero-based.
        /// </summary>
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[9];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[9];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 10 and index 10 give the eleventh note.
        /// </summary>
        [PropertyOrder(10)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[10];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[10];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 11 and index 11 give the twelfth note; the same StringCollectionEditor opens
        /// for it as for every other note row.
        /// </summary>
        [PropertyOrder(11)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[11];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[11];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 12 and index 12 give the thirteenth note.
        /// </summary>
        [PropertyOrder(12)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[12];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[12];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 13 and index 13 give the fourteenth note.
        /// </summary>
        [PropertyOrder(13)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[13];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[13];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 14 and index 14 give the fifteenth note.
        /// </summary>
        [PropertyOrder(14)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[14];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[14];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 15 and index 15 give the sixteenth note.
        /// </summary>
        [PropertyOrder(15)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note16
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[15];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[15];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 16 and index 16 give the seventeenth note, halfway through the 34 slots.
        /// </summary>
        [PropertyOrder(16)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[16];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[16];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 17 and index 17 give the eighteenth note.
        /// </summary>
        [PropertyOrder(17)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[17];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[17];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 18 and index 18 give the nineteenth note.
        /// </summary>
        [PropertyOrder(18)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[18];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[18];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Note20 reads index 19; a read whose slot is null yields null rather than a default
        /// SurveyProperty.
        /// </summary>
        [PropertyOrder(19)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[19];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[19];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 20 and index 20 give the twenty-first note.
        /// </summary>
        [PropertyOrder(20)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[20];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[20];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 21 and index 21 give the twenty-second note.
        /// </summary>
        [PropertyOrder(21)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[21];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[21];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 22 and index 22 give the twenty-third note.
        /// </summary>
        [PropertyOrder(22)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[22];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[22];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 23 and index 23 give the twenty-fourth note.
        /// </summary>
        [PropertyOrder(23)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[23];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[23];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 24 and index 24 give the twenty-fifth note.
        /// </summary>
        [PropertyOrder(24)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note25
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[24];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[24];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 25 and index 25 give the twenty-sixth note.
        /// </summary>
        [PropertyOrder(25)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[25];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[25];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 26 and index 26 give the twenty-seventh note.
        /// </summary>
        [PropertyOrder(26)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note27
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[26];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[26];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 27 and index 27 give the twenty-eighth note.
        /// </summary>
        [PropertyOrder(27)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[27];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[27];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 28 and index 28 give the twenty-ninth note.
        /// </summary>
        [PropertyOrder(28)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note29
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[28];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[28];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Note30 reads index 29; as with every property here, the getter and setter each call the
        /// indexer separately, so one edit looks up the slot twice.
        /// </summary>
        [PropertyOrder(29)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note30
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[29];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[29];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 30 and index 30 give the thirty-first note.
        /// </summary>
        [PropertyOrder(30)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note31
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[30];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[30];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 31 and index 31 give the thirty-second note.
        /// </summary>
        [PropertyOrder(31)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note32
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[31];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[31];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Position 32 and index 32 give the thirty-third note.
        /// </summary>
        [PropertyOrder(32)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note33
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[32];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[32];
              if (fieldNote != null) fieldNote.Note = value;
            }
        }

        /// <summary>
        /// Note34 is the last property and reads index 33, the highest slot reached here. A note at
        /// index 34 or above has no property in this class and cannot be shown or edited through
        /// it.
        /// </summary>
        [PropertyOrder(33)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note34
        {
            get
            {
              SurveyFieldNoteExp fieldNote = this[33];
              return fieldNote == null ? null : fieldNote.Note;
            }
            set
            {
              SurveyFieldNoteExp fieldNote = this[33];
              // The final setter keeps the same rule as the others: with no note in slot 33, the
              // assigned value is discarded.
              if (fieldNote != null) fieldNote.Note = value;
            }
        }
    }
}
