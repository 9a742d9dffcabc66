/*
 * Presents up to fifty field note expressions as separate numbered properties so that a property
 * editor can show and edit each one on its own. Each NoteN property reads and writes the Note of
 * the element that the base indexer returns for position N-1, so Note1 maps to this[0] and Note50
 * to this[49]. When that element is null, the getter returns null and the setter does nothing, so
 * the edit is dropped without an error. Every property carries the same StringCollectionEditor,
 * the same description key and a PropertyOrder value equal to its index, from 0 for Note1 up to 49
 * for Note50.
 */
using Autodesk.Gis.Map.Survey.UI.Utils;
using System.ComponentModel;
using Autodesk.Gis.Map.Utilities;
using System.Drawing.Design;
using System.Runtime.InteropServices;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
	/// <summary>
	/// Utility class for capturing the SurveyFieldNote attributes.
	/// </summary>
	[StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    internal class SurveyFieldNoteExpBase50 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the field note array straight to the base class and does no work of its own.
        /// Every NoteN property goes through the base indexer for positions 0 to 49 and only tests
        /// the result for null. Whatever that indexer returns for a position therefore decides
        /// whether the matching property shows a value and whether an edit to it takes effect.
        /// </summary>
        public SurveyFieldNoteExpBase50(SurveyFieldNoteExp[] fieldNotes) : base(fieldNotes) { }
        /// <summary>
        /// The first Field Note Expression
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(0)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note1 { get { return this[0] != null ? this[0].Note : null; } set { if (this[0] != null) this[0].Note = value; } }
        /// <summary>
        /// Field Note Expression 2
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(1)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note2 { get { return this[1] != null ? this[1].Note : null; } set { if (this[1] != null) this[1].Note = value; } }
        /// <summary>
        /// Field Note Expression 3
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(2)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note3 { get { return this[2] != null ? this[2].Note : null; } set { if (this[2] != null) this[2].Note = value; } }
        /// <summary>
        /// Field Note Expression 4
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(3)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note4 { get { return this[3] != null ? this[3].Note : null; } set { if (this[3] != null) this[3].Note = value; } }
        /// <summary>
        /// Field Note Expression 5
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(4)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note5 { get { return this[4] != null ? this[4].Note : null; } set { if (this[4] != null) this[4].Note = value; } }
        /// <summary>
        /// Field Note Expression 6
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(5)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note6 { get { return this[5] != null ? this[5].Note : null; } set { if (this[5] != null) this[5].Note = value; } }
        /// <summary>
        /// Field Note Expression 7
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(6)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note7 { get { return this[6] != null ? this[6].Note : null; } set { if (this[6] != null) this[6].Note = value; } }
        /// <summary>
        /// Field Note Expression 8
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(7)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note8 { get { return this[7] != null ? this[7].Note : null; } set { if (this[7] != null) this[7].Note = value; } }
        /// <summary>
        /// Field Note Expression 9
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(8)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note9 { get { return this[8] != null ? this[8].Note : null; } set { if (this[8] != null) this[8].Note = value; } }
        /// <summary>
        /// Field Note Expression 10
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(9)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note10 { get { return this[9] != null ? this[9].Note : null; } set { if (this[9] != null) this[9].Note = value; } }
        /// <summary>
        /// Field Note Expression 11
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(10)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note11 { get { return this[10] != null ? this[10].Note : null; } set { if (this[10] != null) this[10].Note = value; } }
        /// <summary>
        /// Field Note Expression 12
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(11)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note12 { get { return this[11] != null ? this[11].Note : null; } set { if (this[11] != null) this[11].Note = value; } }
        /// <summary>
        /// Field Note Expression 13
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(12)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note13 { get { return this[12] != null ? this[12].Note : null; } set { if (this[12] != null) this[12].Note = value; } }
        /// <summary>
        /// Field Note Expression 14
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(13)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note14 { get { return this[13] != null ? this[13].Note : null; } set { if (this[13] != null) this[13].Note = value; } }
        /// <summary>
        /// Field Note Expression 15
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(14)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note15 { get { return this[14] != null ? this[14].Note : null; } set { if (this[14] != null) this[14].Note = value; } }
        /// <summary>
        /// Field Note Expression 16
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(15)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note16 { get { return this[15] != null ? this[15].Note : null; } set { if (this[15] != null) this[15].Note = value; } }
        /// <summary>
        /// Field Note Expression 17
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(16)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note17 { get { return this[16] != null ? this[16].Note : null; } set { if (this[16] != null) this[16].Note = value; } }
        /// <summary>
        /// Field Note Expression 18
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(17)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note18 { get { return this[17] != null ? this[17].Note : null; } set { if (this[17] != null) this[17].Note = value; } }
        /// <summary>
        /// Field Note Expression 19
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(18)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note19 { get { return this[18] != null ? this[18].Note : null; } set { if (this[18] != null) this[18].Note = value; } }
        /// <summary>
        /// Field Note Expression 20
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(19)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note20 { get { return this[19] != null ? this[19].Note : null; } set { if (this[19] != null) this[19].Note = value; } }
        /// <summary>
        /// Field Note Expression 21
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(20)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note21 { get { return this[20] != null ? this[20].Note : null; } set { if (this[20] != null) this[20].Note = value; } }
        /// <summary>
        /// Field Note Expression 22
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(21)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note22 { get { return this[21] != null ? this[21].Note : null; } set { if (this[21] != null) this[21].Note = value; } }
        /// <summary>
        /// Field Note Expression 23
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(22)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note23 { get { return this[22] != null ? this[22].Note : null; } set { if (this[22] != null) this[22].Note = value; } }
        /// <summary>
        /// Field Note Expression 24
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(23)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note24 { get { return this[23] != null ? this[23].Note : null; } set { if (this[23] != null) this[23].Note = value; } }
        /// <summary>
        /// Field Note Expression 25
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(24)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note25 { get { return this[24] != null ? this[24].Note : null; } set { if (this[24] != null) this[24].Note = value; } }
        /// <summary>
        /// Field Note Expression 26
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(25)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note26 { get { return this[25] != null ? this[25].Note : null; } set { if (this[25] != null) this[25].Note = value; } }
        /// <summary>
        /// Field Note Expression 27
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(26)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note27 { get { return this[26] != null ? this[26].Note : null; } set { if (this[26] != null) this[26].Note = value; } }
        /// <summary>
        /// Field Note Expression 28
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(27)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note28 { get { return this[27] != null ? this[27].Note : null; } set { if (this[27] != null) this[27].Note = value; } }
        /// <summary>
        /// Field Note Expression 29
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(28)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note29 { get { return this[28] != null ? this[28].Note : null; } set { if (this[28] != null) this[28].Note = value; } }
        /// <summary>
        /// Field Note Expression 30
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(29)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note30 { get { return this[29] != null ? this[29].Note : null; } set { if (this[29] != null) this[29].Note = value; } }
        /// <summary>
        /// Field Note Expression 31
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(30)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note31 { get { return this[30] != null ? this[30].Note : null; } set { if (this[30] != null) this[30].Note = value; } }
        /// <summary>
        /// Field Note Expression 32
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(31)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note32 { get { return this[31] != null ? this[31].Note : null; } set { if (this[31] != null) this[31].Note = value; } }
        /// <summary>
        /// Field Note Expression 33
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(32)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note33 { get { return this[32] != null ? this[32].Note : null; } set { if (this[32] != null) this[32].Note = value; } }
        /// <summary>
        /// Field Note Expression 34
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(33)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note34 { get { return this[33] != null ? this[33].Note : null; } set { if (this[33] != null) this[33].Note = value; } }
        /// <summary>
        /// Field Note Expression 35
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(34)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note35 { get { return this[34] != null ? this[34].Note : null; } set { if (this[34] != null) this[34].Note = value; } }
        /// <summary>
        /// Field Note Expression 36
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(35)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note36 { get { return this[35] != null ? this[35].Note : null; } set { if (this[35] != null) this[35].Note = value; } }
        /// <summary>
        /// Field Note Expression 37
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(36)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note37 { get { return this[36] != null ? this[36].Note : null; } set { if (this[36] != null) this[36].Note = value; } }
        /// <summary>
        /// Field Note Expression 38
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(37)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note38 { get { return this[37] != null ? this[37].Note : null; } set { if (this[37] != null) this[37].Note = value; } }
        /// <summary>
        /// Field Note Expression 39
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(38)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note39 { get { return this[38] != null ? this[38].Note : null; } set { if (this[38] != null) this[38].Note = value; } }
        /// <summary>
        /// Field Note Expression 40
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(39)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note40 { get { return this[39] != null ? this[39].Note : null; } set { if (this[39] != null) this[39].Note = value; } }
        /// <summary>
        /// Field Note Expression 41
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(40)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note41 { get { return this[40] != null ? this[40].Note : null; } set { if (this[40] != null) this[40].Note = value; } }
        /// <summary>
        /// Field Note Expression 42
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(41)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note42 { get { return this[41] != null ? this[41].Note : null; } set { if (this[41] != null) this[41].Note = value; } }
        /// <summary>
        /// Field Note Expression 43
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(42)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note43 { get { return this[42] != null ? this[42].Note : null; } set { if (this[42] != null) this[42].Note = value; } }
        /// <summary>
        /// Field Note Expression 44
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(43)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note44 { get { return this[43] != null ? this[43].Note : null; } set { if (this[43] != null) this[43].Note = value; } }
        /// <summary>
        /// Field Note Expression 45
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(44)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note45 { get { return this[44] != null ? this[44].Note : null; } set { if (this[44] != null) this[44].Note = value; } }
        /// <summary>
        /// Field Note Expression 46
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(45)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note46 { get { return this[45] != null ? this[45].Note : null; } set { if (this[45] != null) this[45].Note = value; } }
        /// <summary>
        /// Field Note Expression 47
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(46)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note47 { get { return this[46] != null ? this[46].Note : null; } set { if (this[46] != null) this[46].Note = value; } }
        /// <summary>
        /// Field Note Expression 48
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(47)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note48 { get { return this[47] != null ? this[47].Note : null; } set { if (this[47] != null) this[47].Note = value; } }
        /// <summary>
        /// Field Note Expression 49
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(48)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note49 { get { return this[48] != null ? this[48].Note : null; } set { if (this[48] != null) this[48].Note = value; } }
        /// <summary>
        /// Field Note Expression 50
        /// </summary>
        [EditorAttribute(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(49)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note50 { get { return this[49] != null ? this[49].Note : null; } set { if (this[49] != null) this[49].Note = value; } }
    }
}
