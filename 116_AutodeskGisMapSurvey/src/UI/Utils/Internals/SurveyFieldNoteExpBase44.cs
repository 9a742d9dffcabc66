/*
 * Exposes up to forty-four field-note entries as separately named properties that can each be
 * edited on their own. The class passes the array of SurveyFieldNoteExp items to its base. Each
 * NoteN property then goes back through the base indexer at position N-1 to read or replace that
 * item's Note value. This class holds no state beyond what the base keeps, so every read and write
 * goes straight to the underlying item. All properties share the same editor type and description
 * key, and each has an order value one below its number.
 */
namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    using System.ComponentModel;
    using System.Drawing.Design;
    using System.Drawing.Drawing2D;

    using Autodesk.Gis.Map.Survey.Resource;
    using Autodesk.Gis.Map.Survey;

    /// <summary>
    /// Declares no fields of its own. Every property below is a thin view onto whatever
    /// SurveyFieldNoteExpBase stores, addressed by position through the base indexer.
    /// </summary>
    internal class SurveyFieldNoteExpBase44 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Hands the caller's array to the base constructor without checking its length here. How
        /// many of the forty-four properties resolve to an item therefore depends on that array and
        /// on how the base indexer answers each position.
        /// </summary>
        public SurveyFieldNoteExpBase44(SurveyFieldNoteExp[] a) : base(a) { }

        /// <summary>
        /// Note1 maps to index 0 and order value 0. The same three attributes repeat on every
        /// property below, in varying source order. C# attribute order carries no meaning, so that
        /// variation changes nothing.
        /// </summary>
        [PropertyOrder(0)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // Returns null whenever the base indexer yields no item for index 0. Callers must
            // treat a null SurveyProperty as an empty slot, not as a stored null note.
            get
            {
                SurveyProperty val = null;
                var obj = this[0];
                if (obj != null) val = obj.Note;
                return val;
            }
            // A write to a slot with no item is dropped without notice. Nothing is stored or
            // reported, so a later read of Note1 still gives null.
            set
            {
                var obj = this[0];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note2 is the same pattern shifted by one, reading and writing index 1 with order value
        /// 1. EditorAttribute points a property grid at StringCollectionEditor as the UITypeEditor
        /// for this value.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(1)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note2
        {
            get
            {
                // The local starts as null and is replaced only when an item exists. The getter
                // therefore never touches Note on a missing item.
                SurveyProperty val = null;
                var obj = this[1];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[1];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note3 uses index 2. The property number is always one above both the index and the order
        /// value: Note3 gives 3 - 1 = 2 for each.
        /// </summary>
        [PropertyOrder(2)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note3
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[2];
                if (obj != null) val = obj.Note;
                return val;
            }
            // Each setter fetches the item again instead of caching it. A change the base makes to
            // its items between calls is seen on the next write.
            set
            {
                var obj = this[2];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note4 maps to index 3 and order 3. It shares the description key with every other entry,
        /// so all forty-four show the same localized text.
        /// </summary>
        [PropertyOrder(3)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note4
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[3];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[3];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note5 reads and writes index 4. Its order value of 4 places it fifth in the sequence.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(4)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note5
        {
            get
            {
                // The same null-guarded read appears in every getter. When changing the null
                // handling, change all forty-four copies so the entries keep behaving alike.
                SurveyProperty val = null;
                var obj = this[4];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[4];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note6 maps to index 5 and order 5.
        /// </summary>
        [PropertyOrder(5)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note6
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[5];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                // Assigning null here is passed through to the item's Note unchanged, because only
                // the item itself is checked for null, not the value.
                var obj = this[5];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note7 addresses index 6 with order value 6. Renumbering a property means changing both
        /// its index and its order value together.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(6)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note7
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[6];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[6];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note8 uses index 7 and order 7. For example, a read of Note8 with an item at position 7
        /// returns that item's Note object itself.
        /// </summary>
        [PropertyOrder(7)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note8
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[7];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[7];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note9 maps to index 8 and order 8.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(8)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note9
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[8];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[8];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note10 is the first two-digit name. It still follows the N-1 rule: index 9 and order
        /// value 9.
        /// </summary>
        [PropertyOrder(9)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[9];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[9];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note11 maps to index 10 and order 10. Its attribute list has the same three entries as
        /// Note10, differently ordered and with the same effect.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(10)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note11
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[10];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[10];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note12 uses index 11 and order 11.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(11)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[11];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[11];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note13 reads and writes index 12, with order value 12 keeping it after Note12.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(12)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note13
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[12];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[12];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note14 maps to index 13 and order 13.
        /// </summary>
        [PropertyOrder(13)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note14
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[13];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[13];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note15 uses index 14 and order 14. Writes go straight to the item, with no change notice
        /// raised in this class.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(14)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note15
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[14];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[14];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note16 maps to index 15, with PropertyOrder listed last here. That placement has no
        /// effect, and its order value is still 15.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(15)]
        public SurveyProperty Note16
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[15];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[15];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note17 uses index 16 and order 16.
        /// </summary>
        [PropertyOrder(16)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note17
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[16];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[16];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note18 maps to index 17 and order 17.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(17)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[17];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[17];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note19 addresses index 18 and order 18, again with the attributes in a different source
        /// order and the same meaning.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(18)]
        public SurveyProperty Note19
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[18];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[18];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note20 maps to index 19 and order 19.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(19)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[19];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[19];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note21 uses index 20 and order 20. Once more, a missing item reads as null and ignores
        /// writes.
        /// </summary>
        [PropertyOrder(20)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[20];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[20];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note22 maps to index 21 and order 21.
        /// </summary>
        [PropertyOrder(21)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note22
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[21];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[21];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note23 uses index 22 and order 22.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(22)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note23
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[22];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[22];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note24 maps to index 23 and order 23.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(23)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[23];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[23];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note25 addresses index 24 and order 24.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(24)]
        public SurveyProperty Note25
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[24];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[24];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note26 maps to index 25 and order 25. GlobalizedDescription comes first here, with the
        /// same outcome as the other orderings.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(25)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note26
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[25];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[25];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note27 uses index 26 and order 26.
        /// </summary>
        [PropertyOrder(26)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note27
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[26];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[26];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note28 maps to index 27 and order 27.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(27)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note28
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[27];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[27];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note29 addresses index 28 and order 28.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(28)]
        public SurveyProperty Note29
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[28];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[28];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note30 maps to index 29 and order 29. Note30 minus one gives 29 for both values.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(29)]
        public SurveyProperty Note30
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[29];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[29];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note31 uses index 30 and order 30.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(30)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note31
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[30];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[30];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note32 maps to index 31 and order 31.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(31)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note32
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[31];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[31];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note33 addresses index 32 and order 32.
        /// </summary>
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(32)]
        public SurveyProperty Note33
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[32];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[32];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note34 maps to index 33 and order 33.
        /// </summary>
        [PropertyOrder(33)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note34
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[33];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[33];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note35 uses index 34 and order 34.
        /// </summary>
        [PropertyOrder(34)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note35
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[34];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[34];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note36 maps to index 35 and order 35.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        [PropertyOrder(35)]
        public SurveyProperty Note36
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[35];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[35];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note37 addresses index 36 and order 36.
        /// </summary>
        [PropertyOrder(36)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note37
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[36];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[36];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note38 maps to index 37 and order 37.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(37)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note38
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[37];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[37];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note39 uses index 38 and order 38.
        /// </summary>
        [PropertyOrder(38)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note39
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[38];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[38];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note40 maps to index 39 and order 39.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(39)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note40
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[39];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[39];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note41 addresses index 40 and order 40.
        /// </summary>
        [PropertyOrder(40)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note41
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[40];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[40];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note42 maps to index 41 and order 41.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrder(41)]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note42
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[41];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[41];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note43 uses index 42 and order 42.
        /// </summary>
        [PropertyOrder(42)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note43
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[42];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                var obj = this[42];
                if (obj != null) obj.Note = value;
            }
        }

        /// <summary>
        /// Note44 is the last entry, mapping to index 43 and order 43. Any item the base holds
        /// beyond index 43 has no named property here.
        /// </summary>
        [PropertyOrder(43)]
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescription("SurveyFieldNoteDesc")]
        public SurveyProperty Note44
        {
            get
            {
                SurveyProperty val = null;
                var obj = this[43];
                if (obj != null) val = obj.Note;
                return val;
            }
            set
            {
                // As in every other setter, the write happens only when the base indexer returns
                // an item for this position. Otherwise the assignment has no effect.
                var obj = this[43];
                if (obj != null) obj.Note = value;
            }
        }
    }
}
