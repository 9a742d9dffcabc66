/*
 * Exposes a SurveyFieldNoteExp array as 49 separately named properties, Note1 through Note49, so
 * that a property grid can show and edit each note on its own. Each NoteN property asks the base
 * class indexer for element N-1, then reads or writes that element's Note. The indexer returns
 * null for an index outside the array. A missing element, whether the array is too short or the
 * entry is null, makes the getter return null and the setter do nothing. Arrays of any length are
 * accepted, but only indexes 0 to 48 are reachable here. Writes go to the element objects held in
 * the array that was passed to the constructor.
 */
using System.ComponentModel;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map.Survey.Resource;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// LayoutKind.Auto lets the runtime choose the field layout, and CharSet.Auto picks the
    /// platform character set; this class declares no fields of its own, only properties over the
    /// base array.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    internal class SurveyFieldNoteExpBase49:SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array unchanged to the base class, which stores the reference. The array must
        /// not be null, because the base indexer reads its Length. Its length is not checked
        /// against 49: with 5 elements, Note1 to Note5 map to entries and Note6 to Note49 read
        /// null.
        /// </summary>
        public SurveyFieldNoteExpBase49(SurveyFieldNoteExp[] a)
            :base(a)
        {
        }

        #region Field Noteexp

        /// <summary>
        /// Note1 maps to index 0. In every property here, the PropertyOrder value equals the
        /// zero-based index it reads, so the grid lists the slots in array order. All 49 slots
        /// share the description key SurveyFieldNoteDesc, so each shows the same help text.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // ret stays null unless the base indexer finds a non-null element at index 0; an empty
            // array therefore reads as null rather than throwing.
            get
            {
                SurveyFieldNoteExp x0 = base[0];
                SurveyProperty ret = null;
                if (x0 != null) ret = x0.Note;
                return ret;
            }
            // If there is no element at index 0, the assigned value is dropped without any error,
            // so a grid edit on an empty slot has no effect.
            set
            {
                SurveyFieldNoteExp x0 = base[0];
                if (x0 != null) x0.Note = value;
            }
        }
        /// <summary>
        /// Note2 reads index 1. With a one-element array, the base indexer returns null for index
        /// 1, so this slot shows as null and any edit to it is discarded.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            get
            {
                // The two steps, fetching the element and then reading its Note, mean null can
                // come from a missing element or from a Note that is itself null. Callers cannot
                // tell these apart.
                SurveyFieldNoteExp x1 = base[1];
                SurveyProperty ret = null;
                if (x1 != null) ret = x1.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x1 = base[1];
                if (x1 != null) x1.Note = value;
            }
        }
        /// <summary>
        /// Note3 maps to index 2, and PropertyOrder 2 places it third in the grid.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get
            {
                SurveyFieldNoteExp x2 = base[2];
                SurveyProperty ret = null;
                if (x2 != null) ret = x2.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x2 = base[2];
                if (x2 != null) x2.Note = value;
            }
        }
        /// <summary>
        /// Note4 maps to index 3. A null entry inside the array is handled the same way as an index
        /// past the end: it reads null and ignores writes.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            get
            {
                SurveyFieldNoteExp x3 = base[3];
                SurveyProperty ret = null;
                if (x3 != null) ret = x3.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x3 = base[3];
                if (x3 != null) x3.Note = value;
            }
        }
        /// <summary>
        /// Note5 maps to index 4. The setter checks only the element for null, so assigning null
        /// here clears that element's Note.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get
            {
                SurveyFieldNoteExp x4 = base[4];
                SurveyProperty ret = null;
                if (x4 != null) ret = x4.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x4 = base[4];
                if (x4 != null) x4.Note = value;
            }
        }
        /// <summary>
        /// Note6 maps to index 5. With a six-element array, this is the last slot that holds data.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            get
            {
                SurveyFieldNoteExp x5 = base[5];
                SurveyProperty ret = null;
                if (x5 != null) ret = x5.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x5 = base[5];
                if (x5 != null) x5.Note = value;
            }
        }
        /// <summary>
        /// Note7 maps to index 6. The Editor attribute names StringCollectionEditor as the
        /// UITypeEditor the grid uses when this value is edited.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get
            {
                // Each read goes back through the base indexer rather than a cached copy, so
                // replacing entry 6 in the caller's array shows up on the next get.
                SurveyFieldNoteExp x6 = base[6];
                SurveyProperty ret = null;
                if (x6 != null) ret = x6.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x6 = base[6];
                if (x6 != null) x6.Note = value;
            }
        }
        /// <summary>
        /// Note8 maps to index 7. With an 8-element array, Note8 is populated and Note9 onward read
        /// null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            get
            {
                SurveyFieldNoteExp x7 = base[7];
                SurveyProperty ret = null;
                if (x7 != null) ret = x7.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x7 = base[7];
                if (x7 != null) x7.Note = value;
            }
        }
        /// <summary>
        /// Note9 maps to index 8. PropertyOrder 8 keeps it after Note8 in the grid, whatever order
        /// the grid would otherwise use to sort names such as Note10.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get
            {
                SurveyFieldNoteExp x8 = base[8];
                SurveyProperty ret = null;
                if (x8 != null) ret = x8.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x8 = base[8];
                if (x8 != null) x8.Note = value;
            }
        }
        /// <summary>
        /// Note10 maps to index 9. With exactly 10 entries, this is the last readable slot; an 11th
        /// property read returns null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            get
            {
                SurveyFieldNoteExp x9 = base[9];
                SurveyProperty ret = null;
                if (x9 != null) ret = x9.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x9 = base[9];
                if (x9 != null) x9.Note = value;
            }
        }
        /// <summary>
        /// Note11 maps to index 10. With 10 entries, index 10 equals Length, so the base bounds
        /// check fails and the getter returns null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get
            {
                SurveyFieldNoteExp x10 = base[10];
                SurveyProperty ret = null;
                if (x10 != null) ret = x10.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x10 = base[10];
                if (x10 != null) x10.Note = value;
            }
        }
        /// <summary>
        /// Note12 maps to index 11. Reads and writes each fetch the element again, so a get
        /// followed by a set touches the indexer twice.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get
            {
                SurveyFieldNoteExp x11 = base[11];
                SurveyProperty ret = null;
                if (x11 != null) ret = x11.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x11 = base[11];
                if (x11 != null) x11.Note = value;
            }
        }
        /// <summary>
        /// Note13 maps to index 12. The setter writes only into an existing element; it never
        /// creates one for a short array.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get
            {
                SurveyFieldNoteExp x12 = base[12];
                SurveyProperty ret = null;
                if (x12 != null) ret = x12.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x12 = base[12];
                if (x12 != null) x12.Note = value;
            }
        }
        /// <summary>
        /// Note14 maps to index 13. PropertyOrder 13 sets its position relative to the other 48
        /// slots.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            get
            {
                SurveyFieldNoteExp x13 = base[13];
                SurveyProperty ret = null;
                if (x13 != null) ret = x13.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x13 = base[13];
                if (x13 != null) x13.Note = value;
            }
        }
        /// <summary>
        /// Note15 maps to index 14, shown fifteenth in the grid.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            get
            {
                SurveyFieldNoteExp x14 = base[14];
                SurveyProperty ret = null;
                if (x14 != null) ret = x14.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x14 = base[14];
                if (x14 != null) x14.Note = value;
            }
        }
        /// <summary>
        /// Note16 maps to index 15. Writing to this slot when the array has 15 or fewer entries
        /// does nothing.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note16
        {
            get
            {
                SurveyFieldNoteExp x15 = base[15];
                SurveyProperty ret = null;
                if (x15 != null) ret = x15.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x15 = base[15];
                if (x15 != null) x15.Note = value;
            }
        }
        /// <summary>
        /// Note17 maps to index 16. Its getter and setter follow the same null-guarded pattern as
        /// every other slot, with only the index changed.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get
            {
                SurveyFieldNoteExp x16 = base[16];
                SurveyProperty ret = null;
                if (x16 != null) ret = x16.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x16 = base[16];
                if (x16 != null) x16.Note = value;
            }
        }
        /// <summary>
        /// Note18 maps to index 17, the eighteenth element of the array.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get
            {
                SurveyFieldNoteExp x17 = base[17];
                SurveyProperty ret = null;
                if (x17 != null) ret = x17.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x17 = base[17];
                if (x17 != null) x17.Note = value;
            }
        }
        /// <summary>
        /// Note19 maps to index 18. With a 19-element array, this is the last slot with data.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19
        {
            get
            {
                SurveyFieldNoteExp x18 = base[18];
                SurveyProperty ret = null;
                if (x18 != null) ret = x18.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x18 = base[18];
                if (x18 != null) x18.Note = value;
            }
        }
        /// <summary>
        /// Note20 maps to index 19. A 20-element array fills Note1 to Note20, and Note21 to Note49
        /// stay null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(19)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            get
            {
                // Index 19 is read through the base indexer, which checks 0 <= 19 < Length before
                // touching the array.
                SurveyFieldNoteExp x19 = base[19];
                SurveyProperty ret = null;
                if (x19 != null) ret = x19.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x19 = base[19];
                if (x19 != null) x19.Note = value;
            }
        }
        /// <summary>
        /// Note21 maps to index 20, with PropertyOrder 20.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(20)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get
            {
                SurveyFieldNoteExp x20 = base[20];
                SurveyProperty ret = null;
                if (x20 != null) ret = x20.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x20 = base[20];
                if (x20 != null) x20.Note = value;
            }
        }
        /// <summary>
        /// Note22 maps to index 21. Because it shares the description key, its help text is the
        /// same as every other slot's.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(21)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get
            {
                SurveyFieldNoteExp x21 = base[21];
                SurveyProperty ret = null;
                if (x21 != null) ret = x21.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x21 = base[21];
                if (x21 != null) x21.Note = value;
            }
        }
        /// <summary>
        /// Note23 maps to index 22, the twenty-third element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(22)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            get
            {
                SurveyFieldNoteExp x22 = base[22];
                SurveyProperty ret = null;
                if (x22 != null) ret = x22.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x22 = base[22];
                if (x22 != null) x22.Note = value;
            }
        }
        /// <summary>
        /// Note24 maps to index 23. An assignment is ignored unless the array has at least 24
        /// entries and entry 23 is non-null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get
            {
                SurveyFieldNoteExp x23 = base[23];
                SurveyProperty ret = null;
                if (x23 != null) ret = x23.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x23 = base[23];
                if (x23 != null) x23.Note = value;
            }
        }
        /// <summary>
        /// Note25 maps to index 24, midway through the 49 slots.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note25
        {
            get
            {
                SurveyFieldNoteExp x24 = base[24];
                SurveyProperty ret = null;
                if (x24 != null) ret = x24.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x24 = base[24];
                if (x24 != null) x24.Note = value;
            }
        }
        /// <summary>
        /// Note26 maps to index 25. As with the other slots, it exposes only the Note member of the
        /// element, not the element itself.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(25)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26
        {
            get
            {
                SurveyFieldNoteExp x25 = base[25];
                SurveyProperty ret = null;
                if (x25 != null) ret = x25.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x25 = base[25];
                if (x25 != null) x25.Note = value;
            }
        }
        /// <summary>
        /// Note27 maps to index 26, with PropertyOrder 26.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(26)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note27
        {
            get
            {
                SurveyFieldNoteExp x26 = base[26];
                SurveyProperty ret = null;
                if (x26 != null) ret = x26.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x26 = base[26];
                if (x26 != null) x26.Note = value;
            }
        }
        /// <summary>
        /// Note28 maps to index 27. With 27 entries, index 27 is out of range and this slot reads
        /// null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(27)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28
        {
            get
            {
                SurveyFieldNoteExp x27 = base[27];
                SurveyProperty ret = null;
                if (x27 != null) ret = x27.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x27 = base[27];
                if (x27 != null) x27.Note = value;
            }
        }
        /// <summary>
        /// Note29 maps to index 28, the twenty-ninth element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(28)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note29
        {
            get
            {
                SurveyFieldNoteExp x28 = base[28];
                SurveyProperty ret = null;
                if (x28 != null) ret = x28.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x28 = base[28];
                if (x28 != null) x28.Note = value;
            }
        }
        /// <summary>
        /// Note30 maps to index 29. A 30-element array fills every slot up to and including this
        /// one.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(29)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note30
        {
            get
            {
                SurveyFieldNoteExp x29 = base[29];
                SurveyProperty ret = null;
                if (x29 != null) ret = x29.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x29 = base[29];
                if (x29 != null) x29.Note = value;
            }
        }
        /// <summary>
        /// Note31 maps to index 30, with PropertyOrder 30.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(30)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note31
        {
            get
            {
                SurveyFieldNoteExp x30 = base[30];
                SurveyProperty ret = null;
                if (x30 != null) ret = x30.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x30 = base[30];
                if (x30 != null) x30.Note = value;
            }
        }
        /// <summary>
        /// Note32 maps to index 31, the thirty-second element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(31)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note32
        {
            get
            {
                SurveyFieldNoteExp x31 = base[31];
                SurveyProperty ret = null;
                if (x31 != null) ret = x31.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x31 = base[31];
                if (x31 != null) x31.Note = value;
            }
        }
        /// <summary>
        /// Note33 maps to index 32. With 32 entries, Length is 32, so index 32 fails the bounds
        /// check and reads null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(32)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note33
        {
            get
            {
                SurveyFieldNoteExp x32 = base[32];
                SurveyProperty ret = null;
                if (x32 != null) ret = x32.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x32 = base[32];
                if (x32 != null) x32.Note = value;
            }
        }
        /// <summary>
        /// Note34 maps to index 33, with PropertyOrder 33.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(33)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note34
        {
            get
            {
                SurveyFieldNoteExp x33 = base[33];
                SurveyProperty ret = null;
                if (x33 != null) ret = x33.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x33 = base[33];
                if (x33 != null) x33.Note = value;
            }
        }
        /// <summary>
        /// Note35 maps to index 34, the thirty-fifth element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(34)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note35
        {
            get
            {
                SurveyFieldNoteExp x34 = base[34];
                SurveyProperty ret = null;
                if (x34 != null) ret = x34.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x34 = base[34];
                if (x34 != null) x34.Note = value;
            }
        }
        /// <summary>
        /// Note36 maps to index 35. Edits to this slot reach the element object stored at position
        /// 35 of the constructor's array.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(35)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note36
        {
            get
            {
                SurveyFieldNoteExp x35 = base[35];
                SurveyProperty ret = null;
                if (x35 != null) ret = x35.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x35 = base[35];
                if (x35 != null) x35.Note = value;
            }
        }
        /// <summary>
        /// Note37 maps to index 36, with PropertyOrder 36.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(36)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note37
        {
            get
            {
                SurveyFieldNoteExp x36 = base[36];
                SurveyProperty ret = null;
                if (x36 != null) ret = x36.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x36 = base[36];
                if (x36 != null) x36.Note = value;
            }
        }
        /// <summary>
        /// Note38 maps to index 37, the thirty-eighth element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(37)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note38
        {
            get
            {
                SurveyFieldNoteExp x37 = base[37];
                SurveyProperty ret = null;
                if (x37 != null) ret = x37.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x37 = base[37];
                if (x37 != null) x37.Note = value;
            }
        }
        /// <summary>
        /// Note39 maps to index 38. An array shorter than 39 entries leaves this slot null.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(38)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note39
        {
            get
            {
                SurveyFieldNoteExp x38 = base[38];
                SurveyProperty ret = null;
                if (x38 != null) ret = x38.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x38 = base[38];
                if (x38 != null) x38.Note = value;
            }
        }
        /// <summary>
        /// Note40 maps to index 39. A 40-element array makes this the last populated slot.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(39)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note40
        {
            get
            {
                SurveyFieldNoteExp x39 = base[39];
                SurveyProperty ret = null;
                if (x39 != null) ret = x39.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x39 = base[39];
                if (x39 != null) x39.Note = value;
            }
        }
        /// <summary>
        /// Note41 maps to index 40, with PropertyOrder 40.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(40)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note41
        {
            get
            {
                SurveyFieldNoteExp x40 = base[40];
                SurveyProperty ret = null;
                if (x40 != null) ret = x40.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x40 = base[40];
                if (x40 != null) x40.Note = value;
            }
        }
        /// <summary>
        /// Note42 maps to index 41, the forty-second element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(41)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note42
        {
            get
            {
                SurveyFieldNoteExp x41 = base[41];
                SurveyProperty ret = null;
                if (x41 != null) ret = x41.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x41 = base[41];
                if (x41 != null) x41.Note = value;
            }
        }
        /// <summary>
        /// Note43 maps to index 42. A negative index is never used here, so only the upper bound of
        /// the base check applies to these properties.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(42)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note43
        {
            get
            {
                SurveyFieldNoteExp x42 = base[42];
                SurveyProperty ret = null;
                if (x42 != null) ret = x42.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x42 = base[42];
                if (x42 != null) x42.Note = value;
            }
        }
        /// <summary>
        /// Note44 maps to index 43, with PropertyOrder 43.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(43)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note44
        {
            get
            {
                SurveyFieldNoteExp x43 = base[43];
                SurveyProperty ret = null;
                if (x43 != null) ret = x43.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x43 = base[43];
                if (x43 != null) x43.Note = value;
            }
        }
        /// <summary>
        /// Note45 maps to index 44, the forty-fifth element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(44)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note45
        {
            get
            {
                SurveyFieldNoteExp x44 = base[44];
                SurveyProperty ret = null;
                if (x44 != null) ret = x44.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x44 = base[44];
                if (x44 != null) x44.Note = value;
            }
        }
        /// <summary>
        /// Note46 maps to index 45. With 46 entries, this is the last slot that holds data.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(45)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note46
        {
            get
            {
                SurveyFieldNoteExp x45 = base[45];
                SurveyProperty ret = null;
                if (x45 != null) ret = x45.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x45 = base[45];
                if (x45 != null) x45.Note = value;
            }
        }
        /// <summary>
        /// Note47 maps to index 46, with PropertyOrder 46.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(46)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note47
        {
            get
            {
                SurveyFieldNoteExp x46 = base[46];
                SurveyProperty ret = null;
                if (x46 != null) ret = x46.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x46 = base[46];
                if (x46 != null) x46.Note = value;
            }
        }
        /// <summary>
        /// Note48 maps to index 47, the forty-eighth element.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(47)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note48
        {
            get
            {
                SurveyFieldNoteExp x47 = base[47];
                SurveyProperty ret = null;
                if (x47 != null) ret = x47.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x47 = base[47];
                if (x47 != null) x47.Note = value;
            }
        }
        /// <summary>
        /// Note49 maps to index 48, the highest index any property here reads. With a 60-element
        /// array, entries 49 to 59 still sit in the array but no property in this class exposes
        /// them.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(48)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note49
        {
            get
            {
                SurveyFieldNoteExp x48 = base[48];
                SurveyProperty ret = null;
                if (x48 != null) ret = x48.Note;
                return ret;
            }
            set
            {
                SurveyFieldNoteExp x48 = base[48];
                if (x48 != null) x48.Note = value;
            }
        }
        #endregion Field Noteexp
    }
}
