/*
 * Lets a property grid show and edit up to 38 survey field notes side by side, one property per
 * position. The array passed to the constructor goes straight to the base class, and each NoteN
 * property reaches its entry through the base indexer at position N-1, reading or writing that
 * entry's Note. Both accessors tolerate a null entry: the getter reports null and the setter drops
 * the value. Each property registers StringCollectionEditor as its UI type editor. Each has a
 * PropertyOrder value equal to its index and uses the same description key.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.InteropServices;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.UI;
using Autodesk.Gis.Map.Survey.UI.Forms;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Property Page for displaying Survey Field Note attributes. It extends
    /// SurveyFieldNoteExpBase by allowing the entry of 38 property grid entries.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
	internal class SurveyFieldNoteExpBase38 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="a">an array of SurveyFieldNoteExp objects </param>
        public SurveyFieldNoteExpBase38(SurveyFieldNoteExp[] a) : base(a)
        {
        }

        #region SurveyFieldNoteExpBase38 Properties
        /// <summary>
        /// Editor registers StringCollectionEditor as the UITypeEditor the grid uses for this
        /// value. PropertyOrder carries 0, matching the index below. The description is looked up
        /// by the key SurveyFieldNoteDesc, and all 38 properties use that same key.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(0)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            get
			{
                // NoteN reads position N-1 of the base indexer, so Note1 maps to this[0]. The
                // name, the index and the PropertyOrder value must stay in step, or two properties
                // will edit the same entry.
                SurveyFieldNoteExp val = this[0];
                // Starting from null means a position where the indexer yields null reports null,
                // rather than some default SurveyProperty.
                SurveyProperty ret = null;
				// The test stops the getter from throwing NullReferenceException when no entry
				// exists at this position.
				if (val != null) { ret = val.Note; } 
                // This is the single exit: either the entry's Note or the null set above.
                return ret;
			}
            // The setter looks the entry up again instead of reusing anything from the getter, so
            // it writes to whatever the indexer returns for position 0 at the moment of the edit.
            set 
            {
                SurveyFieldNoteExp val = this[0];
                // With no entry here the new value is dropped without an exception, so the edit
                // seems to succeed but nothing is stored.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// PropertyOrder is listed before Editor here. Attribute order in source has no effect, so
        /// this property carries the same three attributes as its neighbours, with order value 1.
        /// </summary>
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            get
            {
                // Note2 maps to this[1]: the number in the name minus one.
                SurveyFieldNoteExp val = this[1];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                // This is the same position the getter uses, so a read after a write addresses the
                // entry at index 1 again.
                SurveyFieldNoteExp val = this[1];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Order value 2 and index 2 belong to Note3.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(2)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get
            {
                // The SurveyProperty is handed back as the entry's Note getter returns it, and
                // this accessor makes no copy of its own.
                SurveyFieldNoteExp val = this[2];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[2];
                // Only the entry is null-checked, not the incoming value, so a null value is
                // assigned to Note unchanged.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note4 pairs order value 3 with index 3.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(3)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            get
            {
                // Index 3 is the fourth position; an edit to Note4 goes through the setter below
                // and ends as an assignment to this[3].Note.
                SurveyFieldNoteExp val = this[3];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[3];
                // The setter has the same null guard as the getter, so a missing entry is never
                // dereferenced on either path.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note5 has order value 4 and index 4, which agree as they do in every property of this
        /// class.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get
            {
                SurveyFieldNoteExp val = this[4];
                SurveyProperty ret = null;
				// The conditional assignment takes the place of an early return; a missing entry
				// still yields the null that ret started with.
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[4];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note6 uses order value 5 and index 5.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(5)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            get
            {
                SurveyFieldNoteExp val = this[5];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[5];
                // The assignment replaces the entry's Note even when the value equals the current
                // one; no comparison is made here.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note7 has order value 6. Its description key is shared with every other property, so
        /// nothing in these attributes tells its description apart from the others.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get
            {
                // Note7 maps to index 6.
                SurveyFieldNoteExp val = this[6];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[6];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note8 carries order value 7 and reads index 7.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(7)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            get
            {
                SurveyFieldNoteExp val = this[7];
                SurveyProperty ret = null;
				// This getter assigns nothing itself; only the setter of this property writes to
				// the entry.
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[7];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note9 has order value 8.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get
            {
                // Index 8: Note9 minus one.
                SurveyFieldNoteExp val = this[8];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[8];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note10 is the first two-digit name, but the rule is unchanged: order value 9 and index
        /// 9.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(9)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            get
            {
                // Position 9, the tenth entry the base indexer can hand out.
                SurveyFieldNoteExp val = this[9];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[9];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note11 uses order value 10.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get
            {
                // The index for Note11 is 10.
                SurveyFieldNoteExp val = this[10];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[10];
                // A write to Note11 lands only on the entry at index 10; the other positions are
                // untouched.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note12 carries order value 11.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get
            {
                // Index 11 for Note12.
                SurveyFieldNoteExp val = this[11];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[11];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note13 has order value 12.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get
            {
                // Each accessor calls the indexer exactly once per access; index 12 here.
                SurveyFieldNoteExp val = this[12];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[12];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note14 is order value 14 minus one, that is 13.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(13)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            get
            {
                // The position is a constant written into each accessor. Inserting a property in
                // the middle therefore means renumbering every later index and order value by
                // hand.
                SurveyFieldNoteExp val = this[13];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[13];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note15 has order value 14.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            get
            {
                // Note15 reads index 14.
                SurveyFieldNoteExp val = this[14];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[14];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note16 uses order value 15.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(15)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note16
        {
            get
            {
                // Index 15 for Note16.
                SurveyFieldNoteExp val = this[15];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[15];
                // As in every setter here, a null entry makes the assignment a no-op rather than
                // an error.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note17 has order value 16.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(16)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get
            {
                // Note17 reads index 16.
                SurveyFieldNoteExp val = this[16];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[16];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note18 carries order value 17.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get
            {
                // Index 17: the eighteenth position.
                SurveyFieldNoteExp val = this[17];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[17];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note19 has order value 18.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(18)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note19
        {
            get
            {
                // Note19 maps to index 18.
                SurveyFieldNoteExp val = this[18];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[18];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note20 carries order value 19.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(19)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            get
            {
                // Index 19 for Note20.
                SurveyFieldNoteExp val = this[19];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[19];
                // The setter never creates an entry: with nothing at index 19, the value is lost.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note21 has order value 20.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(20)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get
            {
                // Note21 reads index 20.
                SurveyFieldNoteExp val = this[20];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[20];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note22 uses order value 21.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(21)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get
            {
                // Index 21 for Note22.
                SurveyFieldNoteExp val = this[21];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[21];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note23 carries order value 22.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(22)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            get
            {
                // Note23 maps to index 22.
                SurveyFieldNoteExp val = this[22];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[22];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note24 has order value 23.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get
            {
                // Index 23 for Note24.
                SurveyFieldNoteExp val = this[23];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[23];
                // The value reaches Note only through this assignment; nothing else in the class
                // stores it.
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note25 uses order value 24.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(24)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note25
        {
            get
            {
                // Note25 reads index 24.
                SurveyFieldNoteExp val = this[24];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[24];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note26 carries order value 25.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(25)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note26
        {
            get
            {
                // Index 25 for Note26.
                SurveyFieldNoteExp val = this[25];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[25];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note27 has order value 26.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(26)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note27
        {
            get
            {
                // Note27 maps to index 26.
                SurveyFieldNoteExp val = this[26];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[26];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note28 uses order value 27.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(27)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note28
        {
            get
            {
                // Index 27 for Note28.
                SurveyFieldNoteExp val = this[27];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[27];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note29 carries order value 28.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(28)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note29
        {
            get
            {
                // Note29 reads index 28.
                SurveyFieldNoteExp val = this[28];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[28];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note30 has order value 29.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(29)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note30
        {
            get
            {
                // Index 29 for Note30.
                SurveyFieldNoteExp val = this[29];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[29];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note31 uses order value 30.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(30)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note31
        {
            get
            {
                // Note31 maps to index 30.
                SurveyFieldNoteExp val = this[30];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[30];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note32 carries order value 31.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(31)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note32
        {
            get
            {
                // Index 31 for Note32.
                SurveyFieldNoteExp val = this[31];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[31];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note33 has order value 32.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(32)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note33
        {
            get
            {
                // Note33 reads index 32.
                SurveyFieldNoteExp val = this[32];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[32];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note34 uses order value 33.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(33)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note34
        {
            get
            {
                // Index 33 for Note34.
                SurveyFieldNoteExp val = this[33];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[33];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note35 carries order value 34.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(34)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note35
        {
            get
            {
                // Note35 maps to index 34.
                SurveyFieldNoteExp val = this[34];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[34];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note36 has order value 35.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(35)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note36
        {
            get
            {
                // Index 35 for Note36.
                SurveyFieldNoteExp val = this[35];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[35];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note37 uses order value 36.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(36)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note37
        {
            get
            {
                // Note37 reads index 36.
                SurveyFieldNoteExp val = this[36];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[36];
                if (val != null) { val.Note = value; } 
            }
        }

        /// <summary>
        /// Note38 is the last property, with order value 37. A further NoteN would need index 37
        /// plus one and the matching order value.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [PropertyOrder(37)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note38
        {
            get
            {
                // Index 37 is the highest position this class reads. Entries the base may hold
                // beyond it have no property here.
                SurveyFieldNoteExp val = this[37];
                SurveyProperty ret = null;
				if (val != null) { ret = val.Note; } 
                return ret;
            }
            set 
            {                 
                SurveyFieldNoteExp val = this[37];
                // Writes stop at index 37; any entry beyond it can be changed only by code outside
                // this class.
                if (val != null) { val.Note = value; } 
            }
        }
        #endregion SurveyFieldNoteExpBase38 Properties
    }
}
