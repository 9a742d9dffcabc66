/*
 * Presents the field-note items held by the base class as 37 separate properties, Note1 to Note37,
 * so that each item's Note can be shown and edited on its own. Every property reaches its item
 * through the base class's integer indexer at a fixed zero-based slot, which is one less than the
 * number in its name. It reads that item's Note and writes back into the same item. A slot whose
 * item is null reads as null and ignores writes. Each property carries the same three attributes:
 * StringCollectionEditor as its UITypeEditor, the shared description key SurveyFieldNoteDesc, and
 * a PropertyOrder equal to its slot.
 */
namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Declares no fields of its own, so all state lives in the base class and is reached only
    /// through this[...]. Properties cover slots 0 to 36, so an item at slot 37 or beyond, if the
    /// base holds one, is not exposed by this class.
    /// </summary>
    internal class SurveyFieldNoteExpBase37 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Hands the array straight to the base constructor without checking it. What happens with
        /// a null array, null entries or a length other than 37 is therefore decided by the base
        /// class and its indexer, not here.
        /// </summary>
        public SurveyFieldNoteExpBase37(SurveyFieldNoteExp[] a)
            : base(a)
        { }

        /// <summary>
        /// The Editor attribute names StringCollectionEditor as the UITypeEditor for this property.
        /// The description key is handed to GlobalizedDescription. PropertyOrder(0) matches the
        /// slot used below, so for Note1 the order is 0 and the item is this[0].
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(0)]
        public SurveyProperty Note1
        {
            // Only a missing item counts as absent. An absent item yields a null SurveyProperty,
            // which the grid shows as an empty value instead of throwing.
            get { return this[0] == null ? null : this[0].Note; }
            // A write to a slot whose item is null is dropped without an exception and creates no
            // item, so after setting Note1 while this[0] is null, Note1 still reads null.
            set
            {
                // The indexer is called twice, once for the check and once for the assignment, and
                // both calls must return the same item for the value to land where the check
                // looked.
                if (this[0] != null)
                    this[0].Note = value;
            }
        }

        /// <summary>
        /// Besides the getter and the setter, the PropertyOrder argument also carries the slot
        /// number, here 1, so changing a slot number means changing it in all three places.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(1)]
        public SurveyProperty Note2
        {
            // The getter and the setter both use this[1].Note, so both must keep pointing at the
            // same slot.
            get { return this[1] == null ? null : this[1].Note; }
            // The check is on the item, not on the value, so assigning null to Note2 does reach
            // this[1].Note whenever the item exists.
            set
            {
                if (this[1] != null)
                    this[1].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(2)]
        public SurveyProperty Note3
        {
            // A null result means either that this[2] is null or that its Note is null, and the
            // getter does not tell the two apart.
            get { return this[2] == null ? null : this[2].Note; }
            // The setter reports nothing back, so a caller cannot tell whether a write to Note3
            // was stored or dropped because this[2] was null; reading Note3 afterwards is the only
            // way to find out through this class.
            set
            {
                if (this[2] != null)
                    this[2].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get { return this[3] == null ? null : this[3].Note; }
            set
            {
                if (this[3] != null)
                    this[3].Note = value;
            }
        }

        /// <summary>
        /// Like every other property here, Note5 touches only its own slot, this[4], and no
        /// property reads or writes a neighbouring item, so editing one note cannot change another
        /// through this class.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(4)]
        public SurveyProperty Note5
        {
            get { return this[4] == null ? null : this[4].Note; }
            set
            {
                if (this[4] != null)
                    this[4].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(5)]
        public SurveyProperty Note6
        {
            // Each get calls this[5] once for the null test and, when the item exists, a second
            // time to read Note.
            get { return this[5] == null ? null : this[5].Note; }
            set
            {
                if (this[5] != null)
                    this[5].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get { return this[6] == null ? null : this[6].Note; }
            set
            {
                if (this[6] != null)
                    this[6].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get { return this[7] == null ? null : this[7].Note; }
            set
            {
                if (this[7] != null)
                    this[7].Note = value;
            }
        }

        /// <summary>
        /// Note9 has order 8, the last single-digit value. The order values are numbers that rise
        /// with the name number, so Note10 (order 9) follows Note9, not Note1 as an alphabetical
        /// sort of the names would place it.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get { return this[8] == null ? null : this[8].Note; }
            set
            {
                if (this[8] != null)
                    this[8].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(9)]
        public SurveyProperty Note10
        {
            get { return this[9] == null ? null : this[9].Note; }
            set
            {
                if (this[9] != null)
                    this[9].Note = value;
            }
        }

        /// <summary>
        /// Note11 has order 10, the first two-digit value; across the class the order arguments run
        /// from 0 to 36 with no gaps or repeats.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(10)]
        public SurveyProperty Note11
        {
            get { return this[10] == null ? null : this[10].Note; }
            set
            {
                if (this[10] != null)
                    this[10].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(11)]
        public SurveyProperty Note12
        {
            get { return this[11] == null ? null : this[11].Note; }
            set
            {
                if (this[11] != null)
                    this[11].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(12)]
        public SurveyProperty Note13
        {
            get { return this[12] == null ? null : this[12].Note; }
            set
            {
                if (this[12] != null)
                    this[12].Note = value;
            }
        }

        /// <summary>
        /// Note14 uses slot 13 and order 13; the name number minus one gives both, for example 14 -
        /// 1 = 13.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(13)]
        public SurveyProperty Note14
        {
            get { return this[13] == null ? null : this[13].Note; }
            set
            {
                if (this[13] != null)
                    this[13].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(14)]
        public SurveyProperty Note15
        {
            get { return this[14] == null ? null : this[14].Note; }
            set
            {
                if (this[14] != null)
                    this[14].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(15)]
        public SurveyProperty Note16
        {
            get { return this[15] == null ? null : this[15].Note; }
            set
            {
                if (this[15] != null)
                    this[15].Note = value;
            }
        }

        /// <summary>
        /// Note17 uses order 16 and slot 16, the same number in the attribute, the getter and the
        /// setter.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(16)]
        public SurveyProperty Note17
        {
            get { return this[16] == null ? null : this[16].Note; }
            set
            {
                if (this[16] != null)
                    this[16].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(17)]
        public SurveyProperty Note18
        {
            get { return this[17] == null ? null : this[17].Note; }
            set
            {
                if (this[17] != null)
                    this[17].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(18)]
        public SurveyProperty Note19
        {
            get { return this[18] == null ? null : this[18].Note; }
            set
            {
                if (this[18] != null)
                    this[18].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(19)]
        public SurveyProperty Note20
        {
            get { return this[19] == null ? null : this[19].Note; }
            set
            {
                if (this[19] != null)
                    this[19].Note = value;
            }
        }

        /// <summary>
        /// Note21 maps to this[20]; the property names are not used as keys anywhere in this class,
        /// only the fixed index is.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(20)]
        public SurveyProperty Note21
        {
            get { return this[20] == null ? null : this[20].Note; }
            set
            {
                if (this[20] != null)
                    this[20].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(21)]
        public SurveyProperty Note22
        {
            get { return this[21] == null ? null : this[21].Note; }
            set
            {
                if (this[21] != null)
                    this[21].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(22)]
        public SurveyProperty Note23
        {
            get { return this[22] == null ? null : this[22].Note; }
            set
            {
                if (this[22] != null)
                    this[22].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(23)]
        public SurveyProperty Note24
        {
            get { return this[23] == null ? null : this[23].Note; }
            set
            {
                if (this[23] != null)
                    this[23].Note = value;
            }
        }

        /// <summary>
        /// All 37 properties share the description key SurveyFieldNoteDesc, so the description
        /// cannot tell one note from another; only the name and the order do.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(24)]
        public SurveyProperty Note25
        {
            get { return this[24] == null ? null : this[24].Note; }
            set
            {
                if (this[24] != null)
                    this[24].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(25)]
        public SurveyProperty Note26
        {
            get { return this[25] == null ? null : this[25].Note; }
            set
            {
                if (this[25] != null)
                    this[25].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(26)]
        public SurveyProperty Note27
        {
            get { return this[26] == null ? null : this[26].Note; }
            set
            {
                if (this[26] != null)
                    this[26].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(27)]
        public SurveyProperty Note28
        {
            get { return this[27] == null ? null : this[27].Note; }
            set
            {
                if (this[27] != null)
                    this[27].Note = value;
            }
        }

        /// <summary>
        /// Note29 reads and writes this[28]. A typo in any one of its three 28s would make this
        /// entry show one item and write another, or sort out of place.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(28)]
        public SurveyProperty Note29
        {
            get { return this[28] == null ? null : this[28].Note; }
            set
            {
                if (this[28] != null)
                    this[28].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(29)]
        public SurveyProperty Note30
        {
            get { return this[29] == null ? null : this[29].Note; }
            set
            {
                if (this[29] != null)
                    this[29].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(30)]
        public SurveyProperty Note31
        {
            get { return this[30] == null ? null : this[30].Note; }
            set
            {
                if (this[30] != null)
                    this[30].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(31)]
        public SurveyProperty Note32
        {
            get { return this[31] == null ? null : this[31].Note; }
            set
            {
                if (this[31] != null)
                    this[31].Note = value;
            }
        }

        /// <summary>
        /// Note33 has order 32. The properties also appear in the source in slot order, so each
        /// order argument can be checked against the position of its block.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(32)]
        public SurveyProperty Note33
        {
            get { return this[32] == null ? null : this[32].Note; }
            set
            {
                if (this[32] != null)
                    this[32].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(33)]
        public SurveyProperty Note34
        {
            get { return this[33] == null ? null : this[33].Note; }
            set
            {
                if (this[33] != null)
                    this[33].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(34)]
        public SurveyProperty Note35
        {
            get { return this[34] == null ? null : this[34].Note; }
            set
            {
                if (this[34] != null)
                    this[34].Note = value;
            }
        }

        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(35)]
        public SurveyProperty Note36
        {
            get { return this[35] == null ? null : this[35].Note; }
            set
            {
                if (this[35] != null)
                    this[35].Note = value;
            }
        }

        /// <summary>
        /// Note37 is the last property, at slot 36 and order 36, which makes 36 the highest slot
        /// reached through this class.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(36)]
        public SurveyProperty Note37
        {
            // If this[36] is null, Note37 reads null like any other slot; nothing here treats the
            // last slot differently.
            get { return this[36] == null ? null : this[36].Note; }
            set
            {
                // Writes to Note37 land in this[36].Note only when that item exists, as with every
                // setter above.
                if (this[36] != null)
                    this[36].Note = value;
            }
        }

    }
}
