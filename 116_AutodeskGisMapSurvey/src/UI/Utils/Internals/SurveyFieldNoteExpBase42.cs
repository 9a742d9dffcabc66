/*
 * Presents up to 42 SurveyFieldNoteExp items as separate named properties, so that a
 * property-browsing editor can show and change each item's Note on its own row. The constructor
 * passes the item array to SurveyFieldNoteExpBase. Each NoteN property then reaches its item
 * through the inherited indexer at position N minus 1, and uses that same number as its
 * PropertyOrder value. A getter returns null when the indexer yields null for its slot, and a
 * setter drops the value in that case. This class keeps no state of its own, so every read and
 * write goes through the base on each call.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Inherits the item storage and the indexer from SurveyFieldNoteExpBase. The subclass adds
    /// only fixed accessors for positions 0 through 41, so that each position can be bound as a
    /// property of its own.
    /// </summary>
    internal class SurveyFieldNoteExpBase42 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// The array goes to the base constructor unchanged. No copy or field is kept here, so
        /// every accessor depends entirely on what the base indexer returns for its position.
        /// </summary>
        public SurveyFieldNoteExpBase42(SurveyFieldNoteExp[] a):base(a)
        {
        }

        /// <summary>
        /// Note1 covers position 0. PropertyOrder and the indexer both take the same zero-based
        /// number, which is one less than the name's suffix. When editing any of these accessors,
        /// keep the two equal so that the order value and the slot read stay in step.
        /// </summary>
        [PropertyOrder(0)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note1
        {
            get
            {
                // Starts as null so that an empty slot yields null instead of throwing a
                // NullReferenceException on exp.Note.
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                // The slot is fetched on every read, not cached, so a change made to the base
                // storage shows up on the next get.
                SurveyFieldNoteExp exp = this[0];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            // Writing assigns through the object the indexer returns, so the change lands on that
            // SurveyFieldNoteExp instance. When position 0 yields null, the value is silently
            // discarded and the caller receives no error or signal.
            set
            {
                SurveyFieldNoteExp exp = this[0];
                if (exp != null)
                {
                    exp.Note= value;
                }
            }
        }

        /// <summary>
        /// Note2 reads and writes position 1, with order value 1.
        /// </summary>
        [PropertyOrder(1)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note2
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[1];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                // Fetched here again rather than reused from the getter, so a set works even when
                // no get came before it.
                SurveyFieldNoteExp exp = this[1];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note3 is position 2. Suffix 3 minus 1 gives the 2 used both in PropertyOrder and in
        /// this[2].
        /// </summary>
        [PropertyOrder(2)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note3
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[2];
                if (exp != null)
                {
                    // Hands back whatever exp.Note currently holds, including null. Nothing here
                    // substitutes a default value.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[2];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note4 binds position 3. The getter and setter each look up the slot on their own, so a
        /// get followed by a set performs two indexer calls.
        /// </summary>
        [PropertyOrder(3)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note4
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[3];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[3];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note5 maps to this[4] with order value 4. The fifth element of the array handed to the
        /// constructor is the one this property exposes, provided the base indexer maps positions
        /// directly.
        /// </summary>
        [PropertyOrder(4)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note5
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[4];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[4];
                if (exp != null)
                {
                    // Only the Note member of the item is replaced. The item object itself stays
                    // in its slot.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note6 is position 5. A null value passed to the setter is stored as it is, because this
        /// code does no validation of the incoming SurveyProperty.
        /// </summary>
        [PropertyOrder(5)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note6
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[5];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[5];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note7, position 6, touches only its own slot. Setting it leaves every other NoteN
        /// unchanged.
        /// </summary>
        [PropertyOrder(6)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note7
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[6];
                if (exp != null)
                {
                    // If the base returns the same item object for several positions, those
                    // properties share one Note. This code does not check for that.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[6];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note8 uses index 7 for both its order value and its lookup. To move it, both numbers
        /// must change together, and the name would then no longer match.
        /// </summary>
        [PropertyOrder(7)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note8
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[7];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                // A null result here covers two cases: the slot itself is null, or the slot's Note
                // is null. The caller cannot tell which from this getter alone.
                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[7];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note9, position 8. The first nine properties correspond to positions 0 through 8, so the
        /// full run of 42 ends at position 41.
        /// </summary>
        [PropertyOrder(8)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note9
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[8];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[8];
                if (exp != null)
                {
                    // The write goes straight to the item without raising any change notification
                    // from this class. Anything watching must learn of the change some other way.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note10 reads this[9]. Its order value of 9 places it after Note9 and before Note11 in
        /// the sequence of order values.
        /// </summary>
        [PropertyOrder(9)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note10
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[9];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[9];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note11 is position 10, the first two-digit index in this run. Its order value is 10
        /// rather than 11.
        /// </summary>
        [PropertyOrder(10)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note11
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[10];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[10];
                if (exp != null)
                {
                    // The same assignment pattern as every other setter here, aimed at position
                    // 10.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note12 corresponds to position 11, so the twelfth array element is its backing item.
        /// </summary>
        [PropertyOrder(11)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note12
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[11];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[11];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note13 uses index 12. Like every NoteN accessor, it returns null instead of failing when
        /// its slot yields no item.
        /// </summary>
        [PropertyOrder(12)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note13
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[12];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[12];
                if (exp != null)
                {
                    // Discards the value when position 12 holds no item, so the property appears
                    // editable in a grid even when nothing can be stored.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note14 is position 13. Its attributes are the same as its neighbours' apart from the
        /// order value.
        /// </summary>
        [PropertyOrder(13)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note14
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[13];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[13];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note15 maps to this[14]. Worked example: suffix 15 gives index and order 14.
        /// </summary>
        [PropertyOrder(14)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note15
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[14];
                if (exp != null)
                {
                    // Reads the note from the item the indexer has just returned. No state from an
                    // earlier call is reused.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[14];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note16 is position 15. The Editor attribute ties it to the same StringCollectionEditor
        /// used by every other NoteN.
        /// </summary>
        [PropertyOrder(15)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note16
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[15];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[15];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note17 is position 16, with order value 16.
        /// </summary>
        [PropertyOrder(16)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note17
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[16];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[16];
                if (exp != null)
                {
                    // Assignment reaches the item at position 16 only. No other index is read or
                    // written during this set.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note18 reads position 17. If the array given to the constructor were shorter, the result
        /// at this index depends entirely on how the base indexer treats positions beyond its
        /// items.
        /// </summary>
        [PropertyOrder(17)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note18
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[17];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[17];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note19 is position 18, with order value 18.
        /// </summary>
        [PropertyOrder(18)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note19
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[18];
                if (exp != null)
                {
                    // When the item is present, its current Note is returned as it is, with no
                    // copying done here.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[18];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note20 is position 19, which marks the end of the first twenty slots, indexes 0 through
        /// 19.
        /// </summary>
        [PropertyOrder(19)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note20
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[19];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[19];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note21 maps to this[20]: 21 minus 1 gives 20 for both the order value and the index.
        /// </summary>
        [PropertyOrder(20)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note21
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[20];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[20];
                if (exp != null)
                {
                    // Writes to position 20. A null item at that position makes this set a no-op.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note22 is position 21, with order value 21.
        /// </summary>
        [PropertyOrder(21)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note22
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[21];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[21];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note23 uses index 22. Like its neighbours, it shares the "SurveyFieldNoteDesc"
        /// description key.
        /// </summary>
        [PropertyOrder(22)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note23
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[22];
                if (exp != null)
                {
                    // The local retVal is changed only on this branch, so a missing item leaves
                    // the initial null in place.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[22];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note24 is position 23, with order value 23.
        /// </summary>
        [PropertyOrder(23)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note24
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[23];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[23];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note25 maps to this[24]: suffix 25 gives the 24 used in both attribute and lookup.
        /// </summary>
        [PropertyOrder(24)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note25
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[24];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[24];
                if (exp != null)
                {
                    // Replaces the note on the item at position 24. The array held by the base
                    // keeps the same item reference.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note26 is position 25, with order value 25.
        /// </summary>
        [PropertyOrder(25)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note26
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[25];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[25];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note27 reads and writes position 26 through the inherited indexer.
        /// </summary>
        [PropertyOrder(26)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note27
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[26];
                if (exp != null)
                {
                    // Returns the Note of the item at position 26 when that item is not null.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[26];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note28 is position 27, with order value 27.
        /// </summary>
        [PropertyOrder(27)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note28
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[27];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[27];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note29 uses index 28. A caller reading it before any item fills that position receives
        /// null rather than an exception from this accessor.
        /// </summary>
        [PropertyOrder(28)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note29
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[28];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[28];
                if (exp != null)
                {
                    // Stores the incoming value on position 28's item. The value is neither copied
                    // nor checked here.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note30 is position 29, the last slot of the first thirty.
        /// </summary>
        [PropertyOrder(29)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note30
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[29];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[29];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note31 maps to this[30], with order value 30.
        /// </summary>
        [PropertyOrder(30)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note31
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[30];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[30];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note32 is position 31, with order value 31.
        /// </summary>
        [PropertyOrder(31)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note32
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[31];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[31];
                if (exp != null)
                {
                    // Writes to the item at position 31. When no item is there, the value is
                    // dropped without notice.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note33 uses index 32: 33 minus 1.
        /// </summary>
        [PropertyOrder(32)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note33
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[32];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[32];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note34 is position 33, with order value 33.
        /// </summary>
        [PropertyOrder(33)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note34
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[33];
                if (exp != null)
                {
                    // Passes through the note of position 33's item, or leaves retVal null when
                    // the item is absent.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[33];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note35 is position 34, with order value 34.
        /// </summary>
        [PropertyOrder(34)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note35
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[34];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[34];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note36 maps to this[35]. Each accessor keeps its index and order value equal, so order
        /// 35 and slot 35 describe the same item.
        /// </summary>
        [PropertyOrder(35)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note36
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[35];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[35];
                if (exp != null)
                {
                    // Sets the note on position 35's item only.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note37 is position 36, with order value 36.
        /// </summary>
        [PropertyOrder(36)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note37
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[36];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[36];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note38 uses index 37. It returns null when the slot is empty, as every NoteN getter
        /// does.
        /// </summary>
        [PropertyOrder(37)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note38
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[37];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[37];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note39 is position 38, with order value 38.
        /// </summary>
        [PropertyOrder(38)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note39
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[38];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[38];
                if (exp != null)
                {
                    // Assigns to the item at position 38 when one exists.
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note40 maps to this[39]: 40 minus 1 gives 39.
        /// </summary>
        [PropertyOrder(39)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note40
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[39];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[39];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note41 is position 40, the second-to-last slot in this class.
        /// </summary>
        [PropertyOrder(40)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note41
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[40];
                if (exp != null)
                {
                    // Reads the note from position 40's item. Null flows back unchanged when
                    // either the item or its note is null.
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[40];
                if (exp != null)
                {
                    exp.Note = value;
                }
            }
        }

        /// <summary>
        /// Note42 is position 41, the highest index any accessor here touches. No property reaches
        /// positions above 41, even if the base holds more items.
        /// </summary>
        [PropertyOrder(41)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
        public Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty Note42
        {
            get
            {
                Autodesk.Gis.Map.Survey.UI.Utils.SurveyProperty retVal = null;
                SurveyFieldNoteExp exp = this[41];
                if (exp != null)
                {
                    retVal = exp.Note;
                }

                return retVal;
            }
            set
            {
                SurveyFieldNoteExp exp = this[41];
                if (exp != null)
                {
                    // The last setter writes to position 41, and only while the indexer returns an
                    // item for it.
                    exp.Note = value;
                }
            }
        }
    }
}
