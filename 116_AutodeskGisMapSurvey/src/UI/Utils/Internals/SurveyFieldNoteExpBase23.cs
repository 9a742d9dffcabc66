/*
 * Presents up to twenty-three field note expressions as separate properties, Note1 through Note23.
 * Each property forwards to one slot of the collection the base class builds from the array given
 * to the constructor. Each property reads or writes only the Note value of the SurveyFieldNoteExp
 * at its fixed zero-based slot, so the array order decides which expression each property shows. A
 * getter yields null, and a setter does nothing, when its slot holds null. The
 * System.ComponentModel attributes give every property the same localized description key, a
 * design-time string collection editor and an order value equal to its slot.
 */
using System.Runtime.InteropServices;
using System.ComponentModel;
using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.Survey.ObjSettingsMgd;
using Autodesk.Gis.Map.Survey.UI.Utils.Internals;
using Autodesk.Gis.Map.Survey.UI;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Base for FN Exp 1-23
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
	class SurveyFieldNoteExpBase23 : SurveyFieldNoteExpBase
	{
        /// <summary>
        /// The array goes straight to the base constructor, and this class keeps no state of its
        /// own. Each Note property later looks up its entry through the base indexer, so entry 0
        /// backs Note1 and entry 22 backs Note23.
        /// </summary>
        public SurveyFieldNoteExpBase23(SurveyFieldNoteExp[] a)
            : base(a)
        {
        }

        /// <summary>
        /// Note 1
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note1
        {
            // Returns the Note of the expression in slot 0, or null when that slot holds no
            // expression.
            get
            {
                // Starting from null gives the getter its result for an empty slot without a
                // second return path.
                SurveyProperty ret = null;

                // Property NoteN always reads slot N minus one, so Note1 uses index 0. The
                // PropertyOrder attribute above carries the same zero-based number.
                SurveyFieldNoteExp fnExp = base[0];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            // Writes go to the same slot the getter reads, so a value set here is what Note1
            // returns while that expression stays at slot 0.
            set
            {
                SurveyFieldNoteExp fnExp = base[0];
                // When slot 0 is null, the assignment is dropped without raising anything, and a
                // later read still returns null.
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 2
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(1)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty ret = null;

                // Index 1 here matches PropertyOrder(1) on this property; both numbers must change
                // together if slots are renumbered.
                SurveyFieldNoteExp fnExp = base[1];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // The setter uses the same index 1 as the getter, so setting Note2 and then
                // reading it gives back the assigned value whenever the slot is filled.
                SurveyFieldNoteExp fnExp = base[1];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 3
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty ret = null;

                // Worked case: 3 minus 1 gives index 2, the third element of the array handed to
                // the constructor.
                SurveyFieldNoteExp fnExp = base[2];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[2];
                // The null test is made per slot, so an empty slot 2 leaves Note1 and Note2
                // working as before.
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 4
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty ret = null;

                // Getter and setter each fetch base[3] afresh instead of caching it, so both
                // always act on whatever the base holds at that index at the time of the call.
                SurveyFieldNoteExp fnExp = base[3];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[3];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 5
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty ret = null;

                SurveyFieldNoteExp fnExp = base[4];
                // A null slot 4 makes Note5 report null. That is the same result as an expression
                // whose Note is null, so the returned value alone does not tell the two cases
                // apart.
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // A value assigned while slot 4 is empty is not stored anywhere and is lost.
                SurveyFieldNoteExp fnExp = base[4];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 6
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty ret = null;

                // Note6 reads index 5, which is its number minus one, the same rule every property
                // in this class follows.
                SurveyFieldNoteExp fnExp = base[5];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // Writing Note6 touches only slot 5; the other twenty-two expressions are left
                // unchanged.
                SurveyFieldNoteExp fnExp = base[5];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 7
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(6)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty ret = null;

                // Index 6 and PropertyOrder(6) agree for Note7, keeping the attribute's order
                // value equal to the slot it reads.
                SurveyFieldNoteExp fnExp = base[6];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[6];
                if (fnExp != null)
                {
                    // Only the Note member of the expression at slot 6 is replaced; the expression
                    // object itself stays in the slot.
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 8
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty ret = null;

                SurveyFieldNoteExp fnExp = base[7];
                if (fnExp != null)
                {
                    // Only the Note member is exposed; no other member of SurveyFieldNoteExp is
                    // reached through these properties.
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[7];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 9
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(8)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty ret = null;

                // Note9 reads index 8; an empty slot here does not affect the properties before or
                // after it.
                SurveyFieldNoteExp fnExp = base[8];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[8];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 10
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty ret = null;

                // Note10 is the first two-digit property, and its slot is 9, not 10. The same
                // off-by-one rule holds through Note23.
                SurveyFieldNoteExp fnExp = base[9];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[9];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 11
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty ret = null;

                // Reading Note11 depends only on slot 10; the entries before it need not be filled
                // for this property to return a value.
                SurveyFieldNoteExp fnExp = base[10];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[10];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 12
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(11)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty ret = null;

                SurveyFieldNoteExp fnExp = base[11];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // If slot 11 is filled, a null value is passed on to the expression as is. Only a
                // null slot is skipped, never a null value.
                SurveyFieldNoteExp fnExp = base[11];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 13
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(12)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note13
        {
            get
            {
                SurveyProperty ret = null;

                // Note13 maps to index 12, and PropertyOrder(12) carries the same number.
                SurveyFieldNoteExp fnExp = base[12];
                if (fnExp != null)
                {
                    // The returned SurveyProperty is whatever the expression at slot 12 holds in
                    // its Note member at the moment of the read.
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[12];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 14
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(13)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note14
        {
            get
            {
                SurveyProperty ret = null;

                // Worked case: Note14 gives 14 minus 1, which is index 13, so this is the
                // fourteenth entry of the constructor array.
                SurveyFieldNoteExp fnExp = base[13];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[13];
                if (fnExp != null)
                {
                    // A successful write here lets the getter return the new value on the next
                    // read of Note14.
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 15
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(14)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note15
        {
            get
            {
                SurveyProperty ret = null;

                // Slot 14 backs Note15; the getter and the setter must keep the same index, or a
                // written value would be read back from a different expression.
                SurveyFieldNoteExp fnExp = base[14];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[14];
                if (fnExp != null)
                {
                    // No check is made on the assigned value before it is stored into the
                    // expression's Note.
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 16
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(15)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note16
        {
            get
            {
                SurveyProperty ret = null;

                // Note16 reads index 15, with PropertyOrder(15) keeping the order value equal to
                // the slot.
                SurveyFieldNoteExp fnExp = base[15];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // An empty slot 15 makes this assignment a silent no-op, the same as for every
                // other Note property.
                SurveyFieldNoteExp fnExp = base[15];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 17
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(16)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note17
        {
            get
            {
                SurveyProperty ret = null;

                // Index 16 for Note17 follows the number-minus-one rule, so a new NoteN property
                // added after the last one would use base[N-1].
                SurveyFieldNoteExp fnExp = base[16];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[16];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 18
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(17)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note18
        {
            get
            {
                SurveyProperty ret = null;

                // Note18 reads slot 17; a null entry yields the initial null unchanged.
                SurveyFieldNoteExp fnExp = base[17];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // The setter repeats the getter's lookup of index 17 rather than sharing a field,
                // since the class keeps no state of its own.
                SurveyFieldNoteExp fnExp = base[17];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 19
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(18)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note19
        {
            get
            {
                SurveyProperty ret = null;

                // Note19 uses index 18, the nineteenth array entry.
                SurveyFieldNoteExp fnExp = base[18];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[18];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 20
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(19)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note20
        {
            get
            {
                SurveyProperty ret = null;

                // Note20 reads slot 19; PropertyOrder(19) matches it.
                SurveyFieldNoteExp fnExp = base[19];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // Writes for Note20 reach slot 19 only when an expression is present there.
                SurveyFieldNoteExp fnExp = base[19];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 21
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(20)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note21
        {
            get
            {
                SurveyProperty ret = null;

                // Note21 reads index 20, following the same mapping.
                SurveyFieldNoteExp fnExp = base[20];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[20];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 22
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(21)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note22
        {
            get
            {
                SurveyProperty ret = null;

                // Note22 reads slot 21, the second-to-last slot used by this class.
                SurveyFieldNoteExp fnExp = base[21];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                SurveyFieldNoteExp fnExp = base[21];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }
        /// <summary>
        /// Note 23
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(22)]
        [Editor(typeof(StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public SurveyProperty Note23
        {
            get
            {
                SurveyProperty ret = null;

                // Index 22 is the highest slot used, so at most twenty-three entries of the
                // constructor array are reachable through these properties. Any further entries
                // are not exposed by this class.
                SurveyFieldNoteExp fnExp = base[22];
                if (fnExp != null)
                {
                    ret = fnExp.Note;
                }

                return ret;
            }
            set
            {
                // The setter for the last property keeps the same null-slot guard, so an array
                // with fewer filled entries leaves Note23 reading null and ignoring writes.
                SurveyFieldNoteExp fnExp = base[22];
                if (fnExp != null)
                {
                    fnExp.Note = value;
                }
            }
        }

	}
}
