/*
 * Exposes a set of survey field notes as thirty-three separately named properties, Note1 through
 * Note33, so that a property grid can show and edit each note in its own row. The constructor
 * hands the note array to SurveyFieldNoteExpBase. Each NoteN property then reaches back through
 * the inherited indexer at position N−1 and reads or writes that element's Note. A slot that
 * yields null reads as null and ignores writes, so no row dereferences a missing element. The
 * PropertyOrder values run from 0 through 32 in step with the indexes, and every property carries
 * the same editor and description key.
 */
namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals {
    /// <summary>
    /// LayoutKind.Auto lets the runtime arrange fields as it chooses, so instances cannot be
    /// marshaled to unmanaged code as a formatted structure. CharSet.Auto only matters if string
    /// fields are marshaled.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto, CharSet=System.Runtime.InteropServices.CharSet.Auto)]
    internal class SurveyFieldNoteExpBase33 : SurveyFieldNoteExpBase {
        
        /// <summary>
        /// The array goes straight to the base constructor with no check here. Whatever happens
        /// with a null, empty or short array is decided by SurveyFieldNoteExpBase and its indexer.
        /// </summary>
        public SurveyFieldNoteExpBase33(SurveyFieldNoteExp[] notes) : 
                base(notes) {
        }
        
        /// <summary>
        /// EditorAttribute names StringCollectionEditor as the UITypeEditor a PropertyGrid opens
        /// for this value. The editor type and the "SurveyFieldNoteDesc" key are identical on all
        /// thirty-three properties, so changing one row's editor or description without the others
        /// makes that row behave differently.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        public SurveyProperty Note1 {
            // Note1 is bound to index 0. The getter reads this[0] and returns that element's Note,
            // or null when the slot itself is null.
            get {
                // Because the result starts as null, an empty slot and a present note whose Note
                // is null look the same to the caller. Code that must tell them apart has to query
                // the indexer directly.
                SurveyProperty result = null;
                // This branch runs only when the slot holds a note.
                if (this[0] != null)
                {
                    result = this[0].Note;
                }
                // The single return keeps one exit for both cases. An empty slot falls through
                // with the initial null.
                return result;
            }
            // A write to an empty slot is dropped without an exception. After such a write, the
            // getter still returns null, so the grid shows no change.
            set {
                if (this[0] != null)
                {
                    // Only the Note of the existing element is replaced. The element held at index
                    // 0 stays the same object, so anything else holding that element sees the new
                    // Note as well.
                    this[0].Note = value;
                }
            }
        }
        
        /// <summary>
        /// PropertyOrder(1) pairs with this[1]. The order number and the index are equal, and both
        /// are one less than the digit in the name, for example Note2 → order 1 → element 1.
        /// </summary>
        [PropertyOrder(1)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2 {
            get {
                SurveyProperty result = null;
                // this[1] is evaluated twice, once for the null test and once for the read. Each
                // access goes through the indexer again rather than using a stored local.
                if (this[1] != null)
                {
                    result = this[1].Note;
                }
                return result;
            }
            // The setter repeats the getter's guard on the same index, so reads and writes agree
            // on which slots count as empty.
            set {
                if (this[1] != null)
                {
                    this[1].Note = value;
                }
            }
        }
        
        /// <summary>
        /// The three attributes are listed in a different order than on Note2. C# applies them the
        /// same regardless of listing order, so the mixed ordering across properties has no effect.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3 {
            get {
                SurveyProperty result = null;
                if (this[2] != null)
                {
                    result = this[2].Note;
                }
                return result;
            }
            // Writes to the third note go only to element 2. No other slot is touched, even when
            // this one is empty.
            set {
                if (this[2] != null)
                {
                    this[2].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note4 maps to index 3 and sits at order 3 among the rows.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4 {
            get {
                SurveyProperty result = null;
                if (this[3] != null)
                {
                    result = this[3].Note;
                }
                return result;
            }
            set {
                // Assigning null here sets element 3's Note to null when the element exists. The
                // element stays in the collection; only its value is cleared.
                if (this[3] != null)
                {
                    this[3].Note = value;
                }
            }
        }
        
        /// <summary>
        /// PropertyOrder and the indexer argument are separate literals. Changing one without the
        /// other puts a row at one position while it reads and writes a different slot.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        public SurveyProperty Note5 {
            get {
                SurveyProperty result = null;
                // Note5 reads element 4. Its getter and setter both test this[4], so the pair
                // keeps the same empty-slot rule as the earlier notes.
                if (this[4] != null)
                {
                    result = this[4].Note;
                }
                return result;
            }
            set {
                if (this[4] != null)
                {
                    this[4].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Sixth row: order 5, index 5, with the same null handling as Note1.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6 {
            get {
                SurveyProperty result = null;
                // An empty slot 5 makes this getter return null rather than throw.
                if (this[5] != null)
                {
                    result = this[5].Note;
                }
                return result;
            }
            set {
                if (this[5] != null)
                {
                    this[5].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note7 maps to element 6.
        /// </summary>
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7 {
            get {
                SurveyProperty result = null;
                if (this[6] != null)
                {
                    result = this[6].Note;
                }
                return result;
            }
            set {
                // The setter writes element 6's Note only when the slot is non-null. Otherwise the
                // value is discarded.
                if (this[6] != null)
                {
                    this[6].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note8 maps to index 7 and order 7.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8 {
            get {
                SurveyProperty result = null;
                if (this[7] != null)
                {
                    result = this[7].Note;
                }
                return result;
            }
            set {
                if (this[7] != null)
                {
                    this[7].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note9 maps to index 8 and order 8, the last single-digit name.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8)]
        public SurveyProperty Note9 {
            get {
                SurveyProperty result = null;
                if (this[8] != null)
                {
                    result = this[8].Note;
                }
                return result;
            }
            set {
                if (this[8] != null)
                {
                    this[8].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Past the single-digit names the off-by-one still holds, for example Note10 →
        /// PropertyOrder(9) → this[9]. Sorted by name alone, Note10 would come before Note2,
        /// whereas the order numbers rise in numeric sequence.
        /// </summary>
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10 {
            get {
                SurveyProperty result = null;
                if (this[9] != null)
                {
                    result = this[9].Note;
                }
                return result;
            }
            set {
                // Writing Note10 changes the Note on element 9 only if that element exists.
                if (this[9] != null)
                {
                    this[9].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note11 maps to index 10 and order 10.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        public SurveyProperty Note11 {
            get {
                SurveyProperty result = null;
                if (this[10] != null)
                {
                    result = this[10].Note;
                }
                return result;
            }
            set {
                if (this[10] != null)
                {
                    this[10].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note12 maps to index 11 and order 11.
        /// </summary>
        [PropertyOrder(11)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12 {
            get {
                SurveyProperty result = null;
                if (this[11] != null)
                {
                    result = this[11].Note;
                }
                return result;
            }
            set {
                if (this[11] != null)
                {
                    this[11].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note13 maps to index 12. Its getter returns null for an empty slot, like the rest.
        /// </summary>
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13 {
            get {
                SurveyProperty result = null;
                if (this[12] != null)
                {
                    result = this[12].Note;
                }
                return result;
            }
            set {
                if (this[12] != null)
                {
                    this[12].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note14 maps to index 13 and order 13.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(13)]
        public SurveyProperty Note14 {
            get {
                SurveyProperty result = null;
                if (this[13] != null)
                {
                    result = this[13].Note;
                }
                return result;
            }
            set {
                if (this[13] != null)
                {
                    this[13].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note15 maps to index 14 and order 14.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(14)]
        public SurveyProperty Note15 {
            get {
                SurveyProperty result = null;
                if (this[14] != null)
                {
                    result = this[14].Note;
                }
                return result;
            }
            set {
                if (this[14] != null)
                {
                    this[14].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note16 maps to index 15 and order 15.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(15)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note16 {
            get {
                SurveyProperty result = null;
                if (this[15] != null)
                {
                    result = this[15].Note;
                }
                return result;
            }
            set {
                // The guard on this[15] means a grid edit on a row without a backing note is
                // silently ignored.
                if (this[15] != null)
                {
                    this[15].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note17 maps to index 16 and order 16.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17 {
            get {
                SurveyProperty result = null;
                if (this[16] != null)
                {
                    result = this[16].Note;
                }
                return result;
            }
            set {
                if (this[16] != null)
                {
                    this[16].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note18 maps to index 17 and order 17.
        /// </summary>
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note18 {
            get {
                SurveyProperty result = null;
                if (this[17] != null)
                {
                    result = this[17].Note;
                }
                return result;
            }
            set {
                if (this[17] != null)
                {
                    this[17].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note19 maps to index 18 and order 18.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19 {
            get {
                SurveyProperty result = null;
                if (this[18] != null)
                {
                    result = this[18].Note;
                }
                return result;
            }
            set {
                if (this[18] != null)
                {
                    this[18].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note20 maps to index 19 and order 19.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(19)]
        public SurveyProperty Note20 {
            get {
                SurveyProperty result = null;
                if (this[19] != null)
                {
                    result = this[19].Note;
                }
                return result;
            }
            set {
                if (this[19] != null)
                {
                    this[19].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note21 maps to index 20 and order 20.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(20)]
        public SurveyProperty Note21 {
            get {
                SurveyProperty result = null;
                if (this[20] != null)
                {
                    result = this[20].Note;
                }
                return result;
            }
            set {
                if (this[20] != null)
                {
                    this[20].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note22 maps to index 21 and order 21.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(21)]
        public SurveyProperty Note22 {
            get {
                SurveyProperty result = null;
                if (this[21] != null)
                {
                    result = this[21].Note;
                }
                return result;
            }
            set {
                if (this[21] != null)
                {
                    this[21].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note23 maps to index 22 and order 22.
        /// </summary>
        [PropertyOrder(22)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23 {
            get {
                SurveyProperty result = null;
                if (this[22] != null)
                {
                    result = this[22].Note;
                }
                return result;
            }
            set {
                if (this[22] != null)
                {
                    this[22].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note24 maps to index 23 and order 23.
        /// </summary>
        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note24 {
            get {
                SurveyProperty result = null;
                if (this[23] != null)
                {
                    result = this[23].Note;
                }
                return result;
            }
            set {
                if (this[23] != null)
                {
                    this[23].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note25 maps to index 24 and order 24.
        /// </summary>
        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note25 {
            get {
                SurveyProperty result = null;
                if (this[24] != null)
                {
                    result = this[24].Note;
                }
                return result;
            }
            set {
                if (this[24] != null)
                {
                    this[24].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note26 maps to index 25 and order 25.
        /// </summary>
        [PropertyOrder(25)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26 {
            get {
                SurveyProperty result = null;
                if (this[25] != null)
                {
                    result = this[25].Note;
                }
                return result;
            }
            set {
                if (this[25] != null)
                {
                    this[25].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note27 maps to index 26 and order 26.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(26)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note27 {
            get {
                SurveyProperty result = null;
                if (this[26] != null)
                {
                    result = this[26].Note;
                }
                return result;
            }
            set {
                if (this[26] != null)
                {
                    this[26].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note28 maps to index 27 and order 27.
        /// </summary>
        [PropertyOrder(27)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28 {
            get {
                SurveyProperty result = null;
                if (this[27] != null)
                {
                    result = this[27].Note;
                }
                return result;
            }
            set {
                if (this[27] != null)
                {
                    this[27].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note29 maps to index 28 and order 28.
        /// </summary>
        [PropertyOrder(28)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note29 {
            get {
                SurveyProperty result = null;
                if (this[28] != null)
                {
                    result = this[28].Note;
                }
                return result;
            }
            set {
                if (this[28] != null)
                {
                    this[28].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note30 maps to index 29 and order 29.
        /// </summary>
        [PropertyOrder(29)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note30 {
            get {
                SurveyProperty result = null;
                if (this[29] != null)
                {
                    result = this[29].Note;
                }
                return result;
            }
            set {
                if (this[29] != null)
                {
                    this[29].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note31 maps to index 30 and order 30.
        /// </summary>
        [PropertyOrder(30)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note31 {
            get {
                SurveyProperty result = null;
                if (this[30] != null)
                {
                    result = this[30].Note;
                }
                return result;
            }
            set {
                if (this[30] != null)
                {
                    this[30].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note32 maps to index 31 and order 31.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(31)]
        public SurveyProperty Note32 {
            get {
                SurveyProperty result = null;
                if (this[31] != null)
                {
                    result = this[31].Note;
                }
                return result;
            }
            set {
                if (this[31] != null)
                {
                    this[31].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Note33 is the last named property, mapping to index 32 and order 32. This class reaches
        /// no index above 32, so any further notes held by the base are not shown through these
        /// properties.
        /// </summary>
        [PropertyOrder(32)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note33 {
            get {
                SurveyProperty result = null;
                // The getter returns element 32's Note, or null when that slot is null.
                if (this[32] != null)
                {
                    result = this[32].Note;
                }
                return result;
            }
            set {
                // The setter writes element 32's Note only when the slot holds an element, and it
                // drops the value otherwise.
                if (this[32] != null)
                {
                    this[32].Note = value;
                }
            }
        }
    }
}
