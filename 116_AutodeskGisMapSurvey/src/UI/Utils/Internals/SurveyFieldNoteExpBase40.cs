/*
 * Exposes forty field-note slots of a survey record as separate properties, Note1 through Note40,
 * so that a property grid can show and edit each slot as its own row. The constructor passes the
 * note array to SurveyFieldNoteExpBase. Each property then reaches its slot through the inherited
 * indexer, with NoteN reading and writing element N - 1. Each getter yields null and each setter
 * does nothing when its element is null, so an empty slot shows as an empty row instead of
 * failing. The attributes on every property choose the string collection editor, a shared
 * description key and an order value equal to the element index.
 */
using System.ComponentModel;
using Autodesk.Gis.Map.Survey;



namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
	#region SurveyFieldNoteBase
    /// <summary>
    /// SurveyFieldNote class for FieldNote Notes of Survey Database
    /// </summary>
    internal class SurveyFieldNoteExpBase40 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// SurveyFieldNote class for FieldNote Notes of Survey Database
        /// </summary>
        public SurveyFieldNoteExpBase40(SurveyFieldNoteExp[] notes)
            : base(notes)
        {
        }

        /// <summary>
        /// The Editor attribute makes a property grid open StringCollectionEditor, registered as a
        /// UITypeEditor, when this row is edited. The description key is the same for all forty
        /// rows, and order 0 places Note1 first.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(0)]
        public SurveyProperty Note1
        {
            // Note1 is bound to element 0 of the inherited indexer. Every NoteN below follows the
            // same rule of using element N - 1, so Note40 ends at element 39.
            get
            {
                // Starting from null gives the result for an empty slot, so the grid receives null
                // instead of a NullReferenceException from reading Note on a missing element.
                SurveyProperty prop = null;
                // The indexer is evaluated twice, once for this test and once for the read below,
                // and both evaluations target element 0.
                if (this[0] != null)
                {
                    prop = this[0].Note;
                }
                return prop;
            }
            // A value assigned while element 0 is null is dropped without an error, so Note1 keeps
            // reading null until element 0 holds an object.
            set
            {
                if (this[0] != null)
                {
                    this[0].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 1 puts Note2 right after Note1. In all forty properties the order value equals the
        /// element index used in the accessors, so changing one without the other would make grid
        /// rows edit a different note than their position suggests.
        /// </summary>
        [Editor(
       typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
       typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(1)]

        public SurveyProperty Note2
        {
            // For Note2 the rule N - 1 gives 2 - 1 = 1, the element read here and written in the
            // setter.
            get
            {
                SurveyProperty prop = null;
                if (this[1] != null)
                {
                    prop = this[1].Note;
                }
                return prop;
            }
            // Stores the edited value into the Note of element 1 only when that element is
            // non-null, matching the getter's check.
            set
            {
                if (this[1] != null)
                {
                    this[1].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 2 with index 2 makes Note3 the third row and the third slot.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(2)]
        public SurveyProperty Note3
        {
            // Returns null rather than throwing when element 2 is null.
            get
            {
                SurveyProperty prop = null;
                if (this[2] != null)
                {
                    prop = this[2].Note;
                }
                return prop;
            }
            set
            {
                // Without this test, assigning Note3 on an empty slot would raise a
                // NullReferenceException while the grid commits the edit.
                if (this[2] != null)
                {
                    this[2].Note = value;
                }
            }
        }

        /// <summary>
        /// Note4 takes order 3 and element 3, and it shares the same description key as every other
        /// row.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(3)]
        public SurveyProperty Note4
        {
            // Note4 maps to element 3 by the rule 4 - 1 = 3.
            get
            {
                SurveyProperty prop = null;
                if (this[3] != null)
                {
                    prop = this[3].Note;
                }
                return prop;
            }
            set
            {
                // A null element 3 turns the assignment into a no-op.
                if (this[3] != null)
                {
                    this[3].Note = value;
                }
            }
        }

        /// <summary>
        /// Note5 sits at order 4, one less than its name number.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(4)]
        public SurveyProperty Note5
        {
            // Reads the fifth slot, element 4, through the inherited indexer.
            get
            {
                SurveyProperty prop = null;
                if (this[4] != null)
                {
                    prop = this[4].Note;
                }
                return prop;
            }
            // Writes to element 4 only when it is present, and otherwise the edit is lost.
            set
            {
                if (this[4] != null)
                {
                    this[4].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 5 keeps Note6 between Note5 and Note7.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(5)]
        public SurveyProperty Note6
        {
            // Element 5 backs Note6, and null comes back when that element is null.
            get
            {
                SurveyProperty prop = null;
                if (this[5] != null)
                {
                    prop = this[5].Note;
                }
                return prop;
            }
            set
            {
                // Guards the write to element 5 the same way the getter guards its read.
                if (this[5] != null)
                {
                    this[5].Note = value;
                }
            }
        }

        /// <summary>
        /// Note7 uses order 6 and element 6.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get
            {
                // Null stays the result unless element 6 holds an object.
                SurveyProperty prop = null;
                if (this[6] != null)
                {
                    prop = this[6].Note;
                }
                return prop;
            }
            // Assigning Note7 changes the Note of element 6 when that element exists.
            set
            {
                if (this[6] != null)
                {
                    this[6].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 7 lines up with element 7 for Note8.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(7)]
        public SurveyProperty Note8
        {
            // For Note8, 8 - 1 = 7 is the element read below.
            get
            {
                SurveyProperty prop = null;
                if (this[7] != null)
                {
                    prop = this[7].Note;
                }
                return prop;
            }
            // Skips the assignment when element 7 is null.
            set
            {
                if (this[7] != null)
                {
                    this[7].Note = value;
                }
            }
        }

        /// <summary>
        /// Note9 sits at order 8.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(8)]
        public SurveyProperty Note9
        {
            // Reads element 8 and returns null for an empty slot.
            get
            {
                SurveyProperty prop = null;
                if (this[8] != null)
                {
                    prop = this[8].Note;
                }
                return prop;
            }
            set
            {
                // An edit to Note9 is discarded if element 8 is null.
                if (this[8] != null)
                {
                    this[8].Note = value;
                }
            }
        }

        /// <summary>
        /// Note10 takes order 9, the tenth position counting from 0.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(9)]
        public SurveyProperty Note10
        {
            // Element 9 backs Note10.
            get
            {
                SurveyProperty prop = null;
                if (this[9] != null)
                {
                    prop = this[9].Note;
                }
                return prop;
            }
            set
            {
                // The null test keeps an empty element 9 from throwing on assignment.
                if (this[9] != null)
                {
                    this[9].Note = value;
                }
            }
        }

        /// <summary>
        /// Note11 takes order 10, matching element 10 below.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(10)]
        public SurveyProperty Note11
        {
            // Reads element 10, giving 11 - 1 = 10.
            get
            {
                SurveyProperty prop = null;
                if (this[10] != null)
                {
                    prop = this[10].Note;
                }
                return prop;
            }
            // Writes element 10 only when it is non-null.
            set
            {
                if (this[10] != null)
                {
                    this[10].Note = value;
                }
            }
        }

        /// <summary>
        /// Note12 uses order 11 and element 11, keeping the name number minus one for both.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(11)]
        public SurveyProperty Note12
        {
            // Hands back element 11's Note, or null when that element is null.
            get
            {
                SurveyProperty prop = null;
                if (this[11] != null)
                {
                    prop = this[11].Note;
                }
                return prop;
            }
            set
            {
                // Element 11 has to be non-null for the write to take effect.
                if (this[11] != null)
                {
                    this[11].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 12 matches element 12 for Note13.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(12)]
        public SurveyProperty Note13
        {
            get
            {
                // Null remains the answer when element 12 is null.
                SurveyProperty prop = null;
                if (this[12] != null)
                {
                    prop = this[12].Note;
                }
                return prop;
            }
            // A new value reaches element 12 only if that element is non-null.
            set
            {
                if (this[12] != null)
                {
                    this[12].Note = value;
                }
            }
        }

        /// <summary>
        /// Note14 sits at order 13.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(13)]
        public SurveyProperty Note14
        {
            // Reads element 13, since 14 - 1 = 13.
            get
            {
                SurveyProperty prop = null;
                if (this[13] != null)
                {
                    prop = this[13].Note;
                }
                return prop;
            }
            set
            {
                // Drops the edit when element 13 is null.
                if (this[13] != null)
                {
                    this[13].Note = value;
                }
            }
        }

        /// <summary>
        /// Note15 takes order 14 and element 14.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(14)]
        public SurveyProperty Note15
        {
            get
            {
                // Null is returned for an empty element 14.
                SurveyProperty prop = null;
                if (this[14] != null)
                {
                    prop = this[14].Note;
                }
                return prop;
            }
            // Writes the Note of element 14 when it is non-null.
            set
            {
                if (this[14] != null)
                {
                    this[14].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 15 and element 15 belong to Note16.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(15)]
        public SurveyProperty Note16
        {
            // Element 15 backs Note16.
            get
            {
                SurveyProperty prop = null;
                if (this[15] != null)
                {
                    prop = this[15].Note;
                }
                return prop;
            }
            set
            {
                // The check stops a NullReferenceException when element 15 is null.
                if (this[15] != null)
                {
                    this[15].Note = value;
                }
            }
        }

        /// <summary>
        /// Note17 uses order 16, one less than its name number.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(16)]
        public SurveyProperty Note17
        {
            // Reads element 16, giving 17 - 1 = 16.
            get
            {
                SurveyProperty prop = null;
                if (this[16] != null)
                {
                    prop = this[16].Note;
                }
                return prop;
            }
            // The write to element 16 happens only when that element is non-null.
            set
            {
                if (this[16] != null)
                {
                    this[16].Note = value;
                }
            }
        }

        /// <summary>
        /// Note18 takes order 17.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(17)]
        public SurveyProperty Note18
        {
            // Element 17 backs Note18, and null means an empty slot.
            get
            {
                SurveyProperty prop = null;
                if (this[17] != null)
                {
                    prop = this[17].Note;
                }
                return prop;
            }
            set
            {
                // Skips the assignment when element 17 is null.
                if (this[17] != null)
                {
                    this[17].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 18 lines up with element 18 for Note19.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(18)]
        public SurveyProperty Note19
        {
            // Reads element 18 through the inherited indexer.
            get
            {
                SurveyProperty prop = null;
                if (this[18] != null)
                {
                    prop = this[18].Note;
                }
                return prop;
            }
            set
            {
                // An edit to Note19 is lost if element 18 is null.
                if (this[18] != null)
                {
                    this[18].Note = value;
                }
            }
        }

        /// <summary>
        /// Note20 is the midpoint of the forty rows, with order 19 and element 19 since 20 - 1 =
        /// 19.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(19)]
        public SurveyProperty Note20
        {
            // Element 19 backs Note20.
            get
            {
                SurveyProperty prop = null;
                if (this[19] != null)
                {
                    prop = this[19].Note;
                }
                return prop;
            }
            // Writes element 19 only when it is non-null.
            set
            {
                if (this[19] != null)
                {
                    this[19].Note = value;
                }
            }
        }

        /// <summary>
        /// Note21 opens the second half of the rows at order 20.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(20)]
        public SurveyProperty Note21
        {
            // Reads element 20, giving 21 - 1 = 20.
            get
            {
                SurveyProperty prop = null;
                if (this[20] != null)
                {
                    prop = this[20].Note;
                }
                return prop;
            }
            set
            {
                // Drops the edit when element 20 is null.
                if (this[20] != null)
                {
                    this[20].Note = value;
                }
            }
        }

        /// <summary>
        /// Note22 uses order 21 and element 21.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(21)]
        public SurveyProperty Note22
        {
            get
            {
                // Null stays the result unless element 21 holds an object.
                SurveyProperty prop = null;
                if (this[21] != null)
                {
                    prop = this[21].Note;
                }
                return prop;
            }
            // Assigns the Note of element 21 when it is non-null.
            set
            {
                if (this[21] != null)
                {
                    this[21].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 22 matches element 22 for Note23.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(22)]
        public SurveyProperty Note23
        {
            // Element 22 backs Note23.
            get
            {
                SurveyProperty prop = null;
                if (this[22] != null)
                {
                    prop = this[22].Note;
                }
                return prop;
            }
            set
            {
                // The null test keeps an empty element 22 from throwing.
                if (this[22] != null)
                {
                    this[22].Note = value;
                }
            }
        }

        /// <summary>
        /// Note24 takes order 23.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(23)]
        public SurveyProperty Note24
        {
            // Reads element 23, since 24 - 1 = 23.
            get
            {
                SurveyProperty prop = null;
                if (this[23] != null)
                {
                    prop = this[23].Note;
                }
                return prop;
            }
            set
            {
                // Skips the write when element 23 is null.
                if (this[23] != null)
                {
                    this[23].Note = value;
                }
            }
        }

        /// <summary>
        /// Note25 sits at order 24 and element 24.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(24)]
        public SurveyProperty Note25
        {
            get
            {
                // Null is returned when element 24 is null.
                SurveyProperty prop = null;
                if (this[24] != null)
                {
                    prop = this[24].Note;
                }
                return prop;
            }
            // The new value reaches element 24 only if that element is non-null.
            set
            {
                if (this[24] != null)
                {
                    this[24].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 25 and element 25 belong to Note26.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(25)]
        public SurveyProperty Note26
        {
            // Element 25 backs Note26.
            get
            {
                SurveyProperty prop = null;
                if (this[25] != null)
                {
                    prop = this[25].Note;
                }
                return prop;
            }
            set
            {
                // Drops the edit when element 25 is null.
                if (this[25] != null)
                {
                    this[25].Note = value;
                }
            }
        }

        /// <summary>
        /// Note27 takes order 26.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(26)]
        public SurveyProperty Note27
        {
            // Reads element 26, giving 27 - 1 = 26.
            get
            {
                SurveyProperty prop = null;
                if (this[26] != null)
                {
                    prop = this[26].Note;
                }
                return prop;
            }
            set
            {
                // An edit to Note27 is lost if element 26 is null.
                if (this[26] != null)
                {
                    this[26].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 27 lines up with element 27 for Note28.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(27)]
        public SurveyProperty Note28
        {
            get
            {
                // Null stays the result unless element 27 holds an object.
                SurveyProperty prop = null;
                if (this[27] != null)
                {
                    prop = this[27].Note;
                }
                return prop;
            }
            // Writes element 27 only when it is non-null.
            set
            {
                if (this[27] != null)
                {
                    this[27].Note = value;
                }
            }
        }

        /// <summary>
        /// Note29 uses order 28 and element 28.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(28)]
        public SurveyProperty Note29
        {
            // Element 28 backs Note29.
            get
            {
                SurveyProperty prop = null;
                if (this[28] != null)
                {
                    prop = this[28].Note;
                }
                return prop;
            }
            set
            {
                // Skips the assignment when element 28 is null.
                if (this[28] != null)
                {
                    this[28].Note = value;
                }
            }
        }

        /// <summary>
        /// Note30 takes order 29, the thirtieth position counting from 0.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(29)]
        public SurveyProperty Note30
        {
            // Reads element 29, since 30 - 1 = 29.
            get
            {
                SurveyProperty prop = null;
                if (this[29] != null)
                {
                    prop = this[29].Note;
                }
                return prop;
            }
            set
            {
                // The check stops a NullReferenceException on an empty element 29.
                if (this[29] != null)
                {
                    this[29].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 30 matches element 30 for Note31.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(30)]
        public SurveyProperty Note31
        {
            // Element 30 backs Note31.
            get
            {
                SurveyProperty prop = null;
                if (this[30] != null)
                {
                    prop = this[30].Note;
                }
                return prop;
            }
            set
            {
                // Drops the edit when element 30 is null.
                if (this[30] != null)
                {
                    this[30].Note = value;
                }
            }
        }

        /// <summary>
        /// Note32 sits at order 31.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(31)]
        public SurveyProperty Note32
        {
            // Reads element 31, giving 32 - 1 = 31.
            get
            {
                SurveyProperty prop = null;
                if (this[31] != null)
                {
                    prop = this[31].Note;
                }
                return prop;
            }
            set
            {
                // Writes element 31 only when it is non-null.
                if (this[31] != null)
                {
                    this[31].Note = value;
                }
            }
        }

        /// <summary>
        /// Note33 takes order 32 and element 32.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(32)]
        public SurveyProperty Note33
        {
            get
            {
                // Null is returned for an empty element 32.
                SurveyProperty prop = null;
                if (this[32] != null)
                {
                    prop = this[32].Note;
                }
                return prop;
            }
            // Assigning Note33 changes the Note of element 32 when that element exists.
            set
            {
                if (this[32] != null)
                {
                    this[32].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 33 lines up with element 33 for Note34.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(33)]
        public SurveyProperty Note34
        {
            // Element 33 backs Note34.
            get
            {
                SurveyProperty prop = null;
                if (this[33] != null)
                {
                    prop = this[33].Note;
                }
                return prop;
            }
            set
            {
                // Skips the write when element 33 is null.
                if (this[33] != null)
                {
                    this[33].Note = value;
                }
            }
        }

        /// <summary>
        /// Note35 uses order 34.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(34)]
        public SurveyProperty Note35
        {
            // Reads element 34, since 35 - 1 = 34.
            get
            {
                SurveyProperty prop = null;
                if (this[34] != null)
                {
                    prop = this[34].Note;
                }
                return prop;
            }
            set
            {
                // An edit to Note35 is lost if element 34 is null.
                if (this[34] != null)
                {
                    this[34].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 35 and element 35 belong to Note36.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(35)]
        public SurveyProperty Note36
        {
            get
            {
                // Null stays the result unless element 35 holds an object.
                SurveyProperty prop = null;
                if (this[35] != null)
                {
                    prop = this[35].Note;
                }
                return prop;
            }
            set
            {
                // The null test keeps an empty element 35 from throwing.
                if (this[35] != null)
                {
                    this[35].Note = value;
                }
            }
        }

        /// <summary>
        /// Note37 takes order 36.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(36)]
        public SurveyProperty Note37
        {
            // Element 36 backs Note37.
            get
            {
                SurveyProperty prop = null;
                if (this[36] != null)
                {
                    prop = this[36].Note;
                }
                return prop;
            }
            set
            {
                // Drops the edit when element 36 is null.
                if (this[36] != null)
                {
                    this[36].Note = value;
                }
            }
        }

        /// <summary>
        /// Note38 sits at order 37 and element 37.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(37)]
        public SurveyProperty Note38
        {
            // Reads element 37, giving 38 - 1 = 37.
            get
            {
                SurveyProperty prop = null;
                if (this[37] != null)
                {
                    prop = this[37].Note;
                }
                return prop;
            }
            set
            {
                // Writes element 37 only when it is non-null.
                if (this[37] != null)
                {
                    this[37].Note = value;
                }
            }
        }

        /// <summary>
        /// Order 38 matches element 38 for Note39.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(38)]
        public SurveyProperty Note39
        {
            // Element 38 backs Note39.
            get
            {
                SurveyProperty prop = null;
                if (this[38] != null)
                {
                    prop = this[38].Note;
                }
                return prop;
            }
            set
            {
                // Skips the assignment when element 38 is null.
                if (this[38] != null)
                {
                    this[38].Note = value;
                }
            }
        }

        /// <summary>
        /// Note40 is the last row, with order 39 and element 39. No property in this class reaches
        /// element 40 or beyond, so only the first forty slots appear in the grid.
        /// </summary>
        [Editor(
        typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor),
        typeof(System.Drawing.Design.UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrder(39)]
        public SurveyProperty Note40
        {
            // Reads element 39, since 40 - 1 = 39, the highest index used by this class.
            get
            {
                // Null is returned when element 39 is null.
                SurveyProperty prop = null;
                if (this[39] != null)
                {
                    prop = this[39].Note;
                }
                return prop;
            }
            // The write to element 39 happens only when that element is non-null.
            set
            {
                // Without this test, editing Note40 on an empty slot would throw a
                // NullReferenceException.
                if (this[39] != null)
                {
                    this[39].Note = value;
                }
            }
        }
    }
	#endregion
}
