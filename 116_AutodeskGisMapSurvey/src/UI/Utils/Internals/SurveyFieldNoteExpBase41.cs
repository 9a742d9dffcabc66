/*
 * Exposes up to forty-one field-note entries as separately named, editable properties, so that
 * component-model tooling such as a property grid can show each entry as its own row. The
 * constructor hands the note array to the base class. After that, each NoteN property reaches its
 * entry through the base indexer at position N minus 1 and reads or writes only that entry's Note
 * value. Nothing is cached here: every get or set asks the indexer again, so this class keeps no
 * state beyond what the base holds. A position for which the indexer returns null reads back as
 * null and silently ignores writes.
 */
using System.Runtime.InteropServices;
using System.Drawing.Design;
using System.ComponentModel;
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Constants;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// The layout attribute lets the runtime choose the field layout and the platform-dependent
    /// character set for marshaling. It plays no part in how the properties below find their slots.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    class SurveyFieldNoteExpBase41 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array of note expressions to the base unchanged, with no length or null check
        /// here. Which of Note1 to Note41 are backed by a real entry therefore depends only on what
        /// the base indexer returns for positions 0 to 40.
        /// </summary>
        public SurveyFieldNoteExpBase41(SurveyFieldNoteExp[] notes)
            : base(notes)
        {
        }
        /// <summary>
        /// Note1 is slot 0, and its PropertyOrder is also 0. That pairing holds for every property
        /// in the class, so NoteN always carries order N minus 1 and reads slot N minus 1. The
        /// Editor attribute names StringCollectionEditor as the UITypeEditor that design-time
        /// tooling opens for this value. The description uses the resource key
        /// "SurveyFieldNoteDesc", which all forty-one properties share.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(0)]
        public SurveyProperty Note1
        {
            get
            {
                // Null is the default result. A caller therefore cannot tell an empty slot from an
                // entry whose Note is itself null.
                SurveyProperty ret = null;
                // The indexer is asked on every read rather than once at construction, so the
                // value always reflects what the base returns at that moment.
                SurveyFieldNoteExp obj = this[0];
                if (obj != null)
                {
                    // Only the Note member of the entry is exposed; any other data the entry
                    // carries is left untouched.
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                // The setter looks the slot up again instead of reusing anything from an earlier
                // get, so it writes to whatever entry the base returns now.
                SurveyFieldNoteExp obj = this[0];
                // With no entry at this position, the assignment is dropped without an exception
                // or any feedback, so an edit on an unbacked row appears to do nothing.
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note2 uses slot 1 and order 1. Reads return that entry's Note, or null when the indexer
        /// yields nothing at 1.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(1)]
        public SurveyProperty Note2
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[1];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            // Like every setter here, this one writes straight through to the entry object and
            // holds no copy of the value in this class.
            set
            {
                SurveyFieldNoteExp obj = this[1];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note3 maps to slot 2. If, for example, the indexer returned entries only at 0 through 2,
        /// Note1 to Note3 would read and accept values, while Note4 onward would read null and
        /// ignore writes.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(2)]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[2];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[2];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note4 maps to slot 3, with order 3 so that it sits directly after Note3 in the ordering.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(3)]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[3];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[3];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note5 maps to slot 4. Its getter and setter each make a separate indexer call, so a get
        /// followed by a set costs two lookups.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(4)]
        public SurveyProperty Note5
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[4];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[4];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note6 maps to slot 5 and follows the same null rule: a missing entry reads as null, and
        /// writes to it are discarded.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(5)]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[5];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[5];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note7 maps to slot 6 and order 6. Only the Note member of that entry is read or
        /// replaced.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(6)]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[6];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[6];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note8 maps to slot 7. Assigning null here passes null on to the entry's Note when the
        /// entry exists; nothing in this class blocks it.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(7)]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[7];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[7];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note9 maps to slot 8, the ninth position counting from zero.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(8)]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[8];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[8];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note10 maps to slot 9 and order 9. The two-digit name still follows the N minus 1 rule,
        /// so it does not use slot 10.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(9)]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[9];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[9];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note11 maps to slot 10, the first slot index with two digits.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(10)]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[10];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[10];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note12 maps to slot 11. It has the same editor and description key as its neighbours, so
        /// tooling shows it with the same editing dialog.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(11)]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[11];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;
            }
            set
            {
                SurveyFieldNoteExp obj = this[11];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note13 maps to slot 12 and order 12.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(12)]
        public SurveyProperty Note13
        {
            get
            {

                // The result starts as null here too, so an absent entry at 12 surfaces as an
                // empty value rather than an error.
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[12];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[12];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note14 maps to slot 13. Reads and writes both go through the base indexer and never
        /// touch the constructor argument directly.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(13)]
        public SurveyProperty Note14
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[13];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[13];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note15 maps to slot 14 and order 14.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(14)]
        public SurveyProperty Note15
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[14];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                // The lookup for slot 14 is repeated on set, so the write goes to the entry the
                // base holds at that moment.
                SurveyFieldNoteExp obj = this[14];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note16 maps to slot 15. A null entry there makes the row read as null and drops edits.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(15)]
        public SurveyProperty Note16
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[15];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[15];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note17 maps to slot 16 and order 16.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(16)]
        public SurveyProperty Note17
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[16];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[16];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note18 maps to slot 17. Its Note value is the SurveyProperty returned unchanged by the
        /// entry.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(17)]
        public SurveyProperty Note18
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[17];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[17];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note19 maps to slot 18 and order 18.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(18)]
        public SurveyProperty Note19
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[18];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[18];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note20 maps to slot 19, the twentieth position counting from zero.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(19)]
        public SurveyProperty Note20
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[19];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                // With no entry at 19, the incoming value is lost without notice.
                SurveyFieldNoteExp obj = this[19];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note21 maps to slot 20 and order 20.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(20)]
        public SurveyProperty Note21
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[20];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[20];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note22 maps to slot 21. Like all the others, it has no backing field, so nothing
        /// survives here if the base returns a different entry later.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(21)]
        public SurveyProperty Note22
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[21];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[21];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note23 maps to slot 22 and order 22.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(22)]
        public SurveyProperty Note23
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[22];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[22];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note24 maps to slot 23. Reading it never creates an entry; a missing one simply yields
        /// null.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(23)]
        public SurveyProperty Note24
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[23];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[23];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note25 maps to slot 24 and order 24.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(24)]
        public SurveyProperty Note25
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[24];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[24];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note26 maps to slot 25, keeping the rule that the order value equals the slot index.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(25)]
        public SurveyProperty Note26
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[25];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[25];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note27 maps to slot 26 and order 26.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(26)]
        public SurveyProperty Note27
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[26];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[26];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note28 maps to slot 27. Writes replace the entry's Note member and nothing else.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(27)]
        public SurveyProperty Note28
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[27];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[27];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note29 maps to slot 28 and order 28.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(28)]
        public SurveyProperty Note29
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[28];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[28];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note30 maps to slot 29, the thirtieth position counting from zero.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(29)]
        public SurveyProperty Note30
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[29];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[29];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note31 maps to slot 30 and order 30.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(30)]
        public SurveyProperty Note31
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[30];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[30];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note32 maps to slot 31. As with every property here, null handling happens in this
        /// class, and the entry itself is never replaced.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(31)]
        public SurveyProperty Note32
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[31];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[31];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note33 maps to slot 32 and order 32.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(32)]
        public SurveyProperty Note33
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[32];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[32];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note34 maps to slot 33. An empty slot makes the getter return its initial null
        /// unchanged.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(33)]
        public SurveyProperty Note34
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[33];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[33];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note35 maps to slot 34 and order 34.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(34)]
        public SurveyProperty Note35
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[34];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[34];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note36 maps to slot 35, still using the shared "SurveyFieldNoteDesc" description key.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(35)]
        public SurveyProperty Note36
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[35];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[35];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note37 maps to slot 36 and order 36.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(36)]
        public SurveyProperty Note37
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[36];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[36];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note38 maps to slot 37. A write there reaches the entry only when the indexer returns a
        /// non-null object.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(37)]
        public SurveyProperty Note38
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[37];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[37];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note39 maps to slot 38 and order 38.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(38)]
        public SurveyProperty Note39
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[38];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[38];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note40 maps to slot 39, one position below the last slot this class exposes.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(39)]
        public SurveyProperty Note40
        {
            get
            {

                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[39];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                SurveyFieldNoteExp obj = this[39];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }

        /// <summary>
        /// Note41 maps to slot 40, the highest index any property here passes to the indexer.
        /// Positions past 40 are never reached through this class.
        /// </summary>
        [Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(System.Drawing.Design.UITypeEditor)), GlobalizedDescription("SurveyFieldNoteDesc"), PropertyOrder(40)]
        public SurveyProperty Note41
        {
            get
            {

                // The null default applies here as well, so an entry absent at 40 reads as an
                // empty value.
                SurveyProperty ret = null;
                SurveyFieldNoteExp obj = this[40];
                if (obj != null)
                {
                    ret = obj.Note;
                }
                return ret;

            }
            set
            {
                // Slot 40 is looked up again on write, and the value is dropped if nothing is
                // there.
                SurveyFieldNoteExp obj = this[40];
                if (obj != null)
                {
                    obj.Note = value;
                }
            }
        }
    }
}
