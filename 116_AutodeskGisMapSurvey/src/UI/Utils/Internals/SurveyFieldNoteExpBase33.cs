namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals {
    /// <summary>
    /// Auto layout lets the runtime arrange the fields freely, so instances of this class cannot be
    /// passed to native code that expects a fixed field order.
    /// </summary>
    [System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Auto, CharSet=System.Runtime.InteropServices.CharSet.Auto)]
    internal class SurveyFieldNoteExpBase33 : SurveyFieldNoteExpBase {
        
        /// <summary>
        /// The notes array goes straight to the base class, and every property below reads through
        /// its indexer. A null entry marks a missing note, which the properties show as empty and
        /// which ignores edits.
        /// </summary>
        public SurveyFieldNoteExpBase33(SurveyFieldNoteExp[] notes) : 
                base(notes) {
        }
        
        /// <summary>
        /// Every note property carries the same three attributes: the text-list editor, the shared
        /// localized description key, and a zero-based display order equal to its slot index, so
        /// the grid lists the notes in slot order.
        /// </summary>
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        public SurveyProperty Note1 {
            get {
                // The slot is read twice, once for the null test and once for the Note access.
                // This assumes the indexer returns the same entry both times.
                bool flag = this[0] == null;
                SurveyProperty result = null;
                // The "true &&" has no effect, so this branch runs only when the slot holds a
                // note.
                if (!(true && flag))
                {
                    SurveyProperty result2 = this[0].Note;
                    result = result2;
                }
                // Null for a missing slot, which the grid shows as an empty value.
                return result;
            }
            set {
                // The setter repeats the null test so that an edit to a missing slot is dropped
                // without an exception and without creating a note.
                bool flag2 = this[0] == null;
                if (!(true && flag2))
                {
                    // A null value passes through unchanged; only a missing slot blocks the
                    // assignment.
                    this[0].Note = value;
                }
            }
        }
        
        /// <summary>
        /// Order 1 goes with slot 1. When a property is added or reordered, its order must stay
        /// equal to its slot index, or the grid shows the notes out of sequence.
        /// </summary>
        [PropertyOrder(1)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2 {
            get {
                // Same pattern as Note1: a null slot reads as null.
                bool flag3 = this[1] == null;
                SurveyProperty result = null;
                if (!(true && flag3))
                {
                    SurveyProperty result2 = this[1].Note;
                    result = result2;
                }
                return result;
            }
            set {
                // An edit to a missing slot is ignored here as well.
                bool flag4 = this[1] == null;
                if (!(true && flag4))
                {
                    this[1].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3 {
            get {
                bool flag5 = this[2] == null;
                SurveyProperty result = null;
                if (!(true && flag5))
                {
                    SurveyProperty result2 = this[2].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag6 = this[2] == null;
                if (!(true && flag6))
                {
                    this[2].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4 {
            get {
                bool flag7 = this[3] == null;
                SurveyProperty result = null;
                if (!(true && flag7))
                {
                    SurveyProperty result2 = this[3].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag8 = this[3] == null;
                if (!(true && flag8))
                {
                    this[3].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        public SurveyProperty Note5 {
            get {
                bool flag9 = this[4] == null;
                SurveyProperty result = null;
                if (!(true && flag9))
                {
                    SurveyProperty result2 = this[4].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag10 = this[4] == null;
                if (!(true && flag10))
                {
                    this[4].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6 {
            get {
                bool flag11 = this[5] == null;
                SurveyProperty result = null;
                if (!(true && flag11))
                {
                    SurveyProperty result2 = this[5].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag12 = this[5] == null;
                if (!(true && flag12))
                {
                    this[5].Note = value;
                }
            }
        }
        
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7 {
            get {
                bool flag13 = this[6] == null;
                SurveyProperty result = null;
                if (!(true && flag13))
                {
                    SurveyProperty result2 = this[6].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag14 = this[6] == null;
                if (!(true && flag14))
                {
                    this[6].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8 {
            get {
                bool flag15 = this[7] == null;
                SurveyProperty result = null;
                if (!(true && flag15))
                {
                    SurveyProperty result2 = this[7].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag16 = this[7] == null;
                if (!(true && flag16))
                {
                    this[7].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8)]
        public SurveyProperty Note9 {
            get {
                bool flag17 = this[8] == null;
                SurveyProperty result = null;
                if (!(true && flag17))
                {
                    SurveyProperty result2 = this[8].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag18 = this[8] == null;
                if (!(true && flag18))
                {
                    this[8].Note = value;
                }
            }
        }
        
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10 {
            get {
                bool flag19 = this[9] == null;
                SurveyProperty result = null;
                if (!(true && flag19))
                {
                    SurveyProperty result2 = this[9].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag20 = this[9] == null;
                if (!(true && flag20))
                {
                    this[9].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        public SurveyProperty Note11 {
            get {
                bool flag21 = this[10] == null;
                SurveyProperty result = null;
                if (!(true && flag21))
                {
                    SurveyProperty result2 = this[10].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag22 = this[10] == null;
                if (!(true && flag22))
                {
                    this[10].Note = value;
                }
            }
        }
        
        [PropertyOrder(11)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12 {
            get {
                bool flag23 = this[11] == null;
                SurveyProperty result = null;
                if (!(true && flag23))
                {
                    SurveyProperty result2 = this[11].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag24 = this[11] == null;
                if (!(true && flag24))
                {
                    this[11].Note = value;
                }
            }
        }
        
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13 {
            get {
                bool flag25 = this[12] == null;
                SurveyProperty result = null;
                if (!(true && flag25))
                {
                    SurveyProperty result2 = this[12].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag26 = this[12] == null;
                if (!(true && flag26))
                {
                    this[12].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(13)]
        public SurveyProperty Note14 {
            get {
                bool flag27 = this[13] == null;
                SurveyProperty result = null;
                if (!(true && flag27))
                {
                    SurveyProperty result2 = this[13].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag28 = this[13] == null;
                if (!(true && flag28))
                {
                    this[13].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(14)]
        public SurveyProperty Note15 {
            get {
                bool flag29 = this[14] == null;
                SurveyProperty result = null;
                if (!(true && flag29))
                {
                    SurveyProperty result2 = this[14].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag30 = this[14] == null;
                if (!(true && flag30))
                {
                    this[14].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(15)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note16 {
            get {
                bool flag31 = this[15] == null;
                SurveyProperty result = null;
                if (!(true && flag31))
                {
                    SurveyProperty result2 = this[15].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag32 = this[15] == null;
                if (!(true && flag32))
                {
                    this[15].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17 {
            get {
                bool flag33 = this[16] == null;
                SurveyProperty result = null;
                if (!(true && flag33))
                {
                    SurveyProperty result2 = this[16].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag34 = this[16] == null;
                if (!(true && flag34))
                {
                    this[16].Note = value;
                }
            }
        }
        
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note18 {
            get {
                bool flag35 = this[17] == null;
                SurveyProperty result = null;
                if (!(true && flag35))
                {
                    SurveyProperty result2 = this[17].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag36 = this[17] == null;
                if (!(true && flag36))
                {
                    this[17].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19 {
            get {
                bool flag37 = this[18] == null;
                SurveyProperty result = null;
                if (!(true && flag37))
                {
                    SurveyProperty result2 = this[18].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag38 = this[18] == null;
                if (!(true && flag38))
                {
                    this[18].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(19)]
        public SurveyProperty Note20 {
            get {
                bool flag39 = this[19] == null;
                SurveyProperty result = null;
                if (!(true && flag39))
                {
                    SurveyProperty result2 = this[19].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag40 = this[19] == null;
                if (!(true && flag40))
                {
                    this[19].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(20)]
        public SurveyProperty Note21 {
            get {
                bool flag41 = this[20] == null;
                SurveyProperty result = null;
                if (!(true && flag41))
                {
                    SurveyProperty result2 = this[20].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag42 = this[20] == null;
                if (!(true && flag42))
                {
                    this[20].Note = value;
                }
            }
        }
        
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(21)]
        public SurveyProperty Note22 {
            get {
                bool flag43 = this[21] == null;
                SurveyProperty result = null;
                if (!(true && flag43))
                {
                    SurveyProperty result2 = this[21].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag44 = this[21] == null;
                if (!(true && flag44))
                {
                    this[21].Note = value;
                }
            }
        }
        
        [PropertyOrder(22)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23 {
            get {
                bool flag45 = this[22] == null;
                SurveyProperty result = null;
                if (!(true && flag45))
                {
                    SurveyProperty result2 = this[22].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag46 = this[22] == null;
                if (!(true && flag46))
                {
                    this[22].Note = value;
                }
            }
        }
        
        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note24 {
            get {
                bool flag47 = this[23] == null;
                SurveyProperty result = null;
                if (!(true && flag47))
                {
                    SurveyProperty result2 = this[23].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag48 = this[23] == null;
                if (!(true && flag48))
                {
                    this[23].Note = value;
                }
            }
        }
        
        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note25 {
            get {
                bool flag49 = this[24] == null;
                SurveyProperty result = null;
                if (!(true && flag49))
                {
                    SurveyProperty result2 = this[24].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag50 = this[24] == null;
                if (!(true && flag50))
                {
                    this[24].Note = value;
                }
            }
        }
        
        [PropertyOrder(25)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26 {
            get {
                bool flag51 = this[25] == null;
                SurveyProperty result = null;
                if (!(true && flag51))
                {
                    SurveyProperty result2 = this[25].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag52 = this[25] == null;
                if (!(true && flag52))
                {
                    this[25].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(26)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note27 {
            get {
                bool flag53 = this[26] == null;
                SurveyProperty result = null;
                if (!(true && flag53))
                {
                    SurveyProperty result2 = this[26].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag54 = this[26] == null;
                if (!(true && flag54))
                {
                    this[26].Note = value;
                }
            }
        }
        
        [PropertyOrder(27)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28 {
            get {
                bool flag55 = this[27] == null;
                SurveyProperty result = null;
                if (!(true && flag55))
                {
                    SurveyProperty result2 = this[27].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag56 = this[27] == null;
                if (!(true && flag56))
                {
                    this[27].Note = value;
                }
            }
        }
        
        [PropertyOrder(28)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note29 {
            get {
                bool flag57 = this[28] == null;
                SurveyProperty result = null;
                if (!(true && flag57))
                {
                    SurveyProperty result2 = this[28].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag58 = this[28] == null;
                if (!(true && flag58))
                {
                    this[28].Note = value;
                }
            }
        }
        
        [PropertyOrder(29)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note30 {
            get {
                bool flag59 = this[29] == null;
                SurveyProperty result = null;
                if (!(true && flag59))
                {
                    SurveyProperty result2 = this[29].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag60 = this[29] == null;
                if (!(true && flag60))
                {
                    this[29].Note = value;
                }
            }
        }
        
        [PropertyOrder(30)]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note31 {
            get {
                bool flag61 = this[30] == null;
                SurveyProperty result = null;
                if (!(true && flag61))
                {
                    SurveyProperty result2 = this[30].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag62 = this[30] == null;
                if (!(true && flag62))
                {
                    this[30].Note = value;
                }
            }
        }
        
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(31)]
        public SurveyProperty Note32 {
            get {
                bool flag63 = this[31] == null;
                SurveyProperty result = null;
                if (!(true && flag63))
                {
                    SurveyProperty result2 = this[31].Note;
                    result = result2;
                }
                return result;
            }
            set {
                bool flag64 = this[31] == null;
                if (!(true && flag64))
                {
                    this[31].Note = value;
                }
            }
        }
        
        /// <summary>
        /// This is the last slot, index 32. The class provides no properties past this point, so a
        /// thirty-fourth note, if present, never appears in the grid.
        /// </summary>
        [PropertyOrder(32)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note33 {
            get {
                // Slot 32 needs an array of at least thirty-three entries. What happens with a
                // shorter array depends on the base indexer.
                bool flag65 = this[32] == null;
                SurveyProperty result = null;
                if (!(true && flag65))
                {
                    SurveyProperty result2 = this[32].Note;
                    result = result2;
                }
                return result;
            }
            set {
                // As with the other slots, a null slot makes this assignment a no-op.
                bool flag66 = this[32] == null;
                if (!(true && flag66))
                {
                    this[32].Note = value;
                }
            }
        }
    }
}
