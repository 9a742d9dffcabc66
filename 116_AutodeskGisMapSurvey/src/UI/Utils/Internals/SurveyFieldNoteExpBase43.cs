/*
 * Exposes 43 field-note entries as separate editable properties, Note1 through Note43. Each
 * property forwards to one slot of the SurveyFieldNoteExp array that the constructor hands to the
 * base class. NoteN reads and writes the Note of the item at zero-based index N-1 through the
 * inherited indexer. It also carries that same index as its PropertyOrder value, the shared
 * description key and a StringCollectionEditor editor registration. The class keeps no state of
 * its own, so the array given at construction decides what every property sees. A slot whose item
 * comes back null reads as null and ignores writes.
 */
using System.Drawing.Design;
using System.ComponentModel;
using System.Resources;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// LayoutKind.Auto lets the runtime choose where fields go, so no code may rely on a fixed
    /// memory layout for this type. The class adds no fields, only 43 forwarding properties, and
    /// the highest index any of them touches is 42.
    /// </summary>
    [StructLayout(LayoutKind.Auto, CharSet = CharSet.Auto)]
    internal class SurveyFieldNoteExpBase43 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the array straight to the base constructor and keeps no reference of its own, so
        /// every later property access goes through the base indexer. The base class, not this
        /// class, decides what happens when a is null, shorter than 43 entries or longer.
        /// </summary>
        public SurveyFieldNoteExpBase43(SurveyFieldNoteExp[] a)
            : base(a)
        {
        }


        /// <summary>
        /// Note1 is bound to slot 0. Both accessors use the literal index 0, and PropertyOrder(0)
        /// gives it the same number, so its order value and its array position agree. The Editor
        /// attribute registers StringCollectionEditor as the UITypeEditor for the value. All 43
        /// properties share the same description key, so only the name and order value tell them
        /// apart.
        /// </summary>
        [PropertyOrderAttribute(0)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note1
        {
            // Fetches the slot once into a local, then returns its Note or null, so a null item is
            // never dereferenced.
            get
            {
                // hasValue is true when the item is null, which is the reverse of what the name
                // suggests. The branch guarded by !hasValue is the one that has an item to read.
                bool hasValue;
                SurveyFieldNoteExp item;
                // Starting at null makes null the answer for a missing item without an else
                // branch.
                SurveyProperty result = null;
                item = this[0];
                hasValue = item == null;
                if (!hasValue)
                {
                    // Returns the item's Note as it is; this class makes no copy or conversion of
                    // it.
                    result = item.Note;
                }
                return result;
            }
            // Assigns value to the Note of the item at slot 0 only when that item exists. With a
            // null item the assignment is dropped with no exception or signal, so a caller that
            // sets Note1 and reads it back gets null again.
            set
            {
                bool hasValue;
                // Looks the slot up afresh on every set, so the write goes to whatever item the
                // base indexer yields at that moment, not to one seen by an earlier get.
                SurveyFieldNoteExp item = this[0];
                hasValue = item == null;
                if (!hasValue)
                {
                    // value is handed on without any check in this class, null included.
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note2 repeats the Note1 pattern with slot 1 and PropertyOrder(1). The index literal
        /// appears once in each accessor, and the two must stay equal or a read and a write would
        /// reach different items.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(1)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note2
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[1];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            // Like every setter here, this one creates no item when slot 1 is empty; it only
            // writes into an existing one.
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[1];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note3 uses slot 2 and order 2. Its attributes are listed in a different sequence than on
        /// Note2, which has no meaning in C#; the index literal is what binds the property.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(2)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note3
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[2];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[2];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note4 uses slot 3 and order 3. For example, setting Note4 to a property p stores p on
        /// the Note of this[3], and reading Note4 afterwards returns the Note of that same item.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(3)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note4
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[3];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[3];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note5 reads and writes slot 4 with PropertyOrder(4). The rule throughout is slot =
        /// number in the name minus one, so 5 - 1 = 4.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(4)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note5
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[4];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[4];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note6 uses slot 5 and order 5. Renaming the property would change only its name; the
        /// literal 5 in both accessors ties it to the sixth array entry.
        /// </summary>
        [PropertyOrderAttribute(5)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note6
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[5];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[5];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note7 uses slot 6 and order 6. A null item at index 6 makes this property read null and
        /// ignore assignments, and the neighbouring notes are not affected.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(6)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note7
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[6];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[6];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note8 uses slot 7 and order 7. It has the same description key as the rest, so a
        /// description lookup cannot tell it apart from the other notes.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(7)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note8
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[7];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[7];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note9 uses slot 8 and order 8, and is the last property with a single-digit name.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(8)]
        public SurveyProperty Note9
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[8];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[8];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note10 uses slot 9 and order 9. From here the names have two digits, but the rule still
        /// holds: Note10 maps to index 9, not 10.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(9)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note10
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[9];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[9];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note11 uses slot 10 and order 10. Each accessor calls the indexer once per access, so a
        /// get followed by a set performs two separate lookups of index 10.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(10)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note11
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[10];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[10];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note12 uses slot 11 and order 11. As on every note property, the getter hands back
        /// whatever the item's Note holds and the setter passes its value on unvalidated.
        /// </summary>
        [PropertyOrderAttribute(11)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note12
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[11];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[11];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note13 uses slot 12 and order 12. If the array holds fewer than 13 entries, the base
        /// indexer decides what this[12] does; this property guards only against a null result.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(12)]
        public SurveyProperty Note13
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[12];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[12];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note14 uses slot 13 and order 13. Nothing here caches a result, so each read returns the
        /// item's current Note.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(13)]
        public SurveyProperty Note14
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[13];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[13];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note15 uses slot 14 and order 14. For example, when the fifteenth element of the
        /// constructor array is null, Note15 returns null and a set is ignored.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(14)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note15
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[14];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[14];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note16 uses slot 15 and order 15. Its Editor attribute names the same
        /// StringCollectionEditor type as all the others, so a change to that editor affects all 43
        /// notes at once.
        /// </summary>
        [PropertyOrderAttribute(15)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note16
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[15];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[15];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note17 uses slot 16 and order 16. A property for a further slot would follow this shape,
        /// with both index literals and the order value raised together.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(16)]
        public SurveyProperty Note17
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[16];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[16];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note18 uses slot 17 and order 17. The order value and the slot literal are separate
        /// constants, so editing one without the other lets the order value and the array position
        /// drift apart.
        /// </summary>
        [PropertyOrderAttribute(17)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note18
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[17];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[17];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note19 uses slot 18 and order 18. It is not linked to Note18 or Note20 in any way; each
        /// property touches only its own index.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(18)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note19
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[18];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[18];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note20 uses slot 19 and order 19, because the name-minus-one rule gives 20 - 1 = 19.
        /// </summary>
        [PropertyOrderAttribute(19)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note20
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[19];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[19];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note21 uses slot 20 and order 20. Its null default in the getter and its silent skip in
        /// the setter behave exactly as on Note1.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(20)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note21
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[20];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[20];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note22 uses slot 21 and order 21. Assigning Note22 changes only the Note of this[21],
        /// and no other item moves or changes.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(21)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note22
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[21];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[21];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note23 uses slot 22 and order 22. The setter does not create or replace a null item
        /// here, so the slot stays empty for as long as the base indexer keeps returning null for
        /// it.
        /// </summary>
        [PropertyOrderAttribute(22)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note23
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[22];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[22];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note24 uses slot 23 and order 23. Reads and writes share the type SurveyProperty, so
        /// Note24 = Note1 passes the value from slot 0 into slot 23; if slot 0 has no item, slot 23
        /// receives null.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(23)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note24
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[23];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[23];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note25 uses slot 24 and order 24. The literal 24 appears twice below, once per accessor,
        /// and both must change together.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(24)]
        public SurveyProperty Note25
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[24];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[24];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note26 uses slot 25 and order 25. The setter looks the item up again rather than reusing
        /// anything from a previous get.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(25)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note26
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[25];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[25];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note27 uses slot 26 and order 26. The indexer is inherited, so any range or null
        /// behaviour for index 26 comes from SurveyFieldNoteExpBase.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(26)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note27
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[26];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[26];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note28 uses slot 27 and order 27. It keeps the same null-guarded get and set as every
        /// other note property.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(27)]
        public SurveyProperty Note28
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[27];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[27];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note29 uses slot 28 and order 28, because 29 - 1 = 28.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(28)]
        public SurveyProperty Note29
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[28];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[28];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note30 uses slot 29 and order 29. It is the thirtieth array element and, like the
        /// others, the constructor argument alone decides its contents.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(29)]
        public SurveyProperty Note30
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[29];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[29];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note31 uses slot 30 and order 30. A read on an empty slot here yields null, not an
        /// exception from this class.
        /// </summary>
        [PropertyOrderAttribute(30)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note31
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[30];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[30];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note32 uses slot 31 and order 31. Its setter drops the assignment when this[31] is null.
        /// </summary>
        [PropertyOrderAttribute(31)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note32
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[31];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[31];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note33 uses slot 32 and order 32. The getter's local is declared before it is assigned,
        /// while the setter declares and assigns in one step; both reach the same single indexer
        /// call.
        /// </summary>
        [PropertyOrderAttribute(32)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note33
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[32];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[32];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note34 uses slot 33 and order 33. Like its neighbours, it shares the description key, so
        /// its name carries its identity.
        /// </summary>
        [PropertyOrderAttribute(33)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note34
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[33];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[33];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note35 uses slot 34 and order 34. If the index literal were changed in only one
        /// accessor, reads would come from one item and writes would go to another.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(34)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note35
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[34];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[34];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note36 uses slot 35 and order 35. Reading it has no side effect on the array or the
        /// item.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(35)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note36
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[35];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[35];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note37 uses slot 36 and order 36, because 37 - 1 = 36.
        /// </summary>
        [PropertyOrderAttribute(36)]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note37
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[36];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[36];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note38 uses slot 37 and order 37. Setting it writes only to the Note of this[37] and
        /// leaves the other 42 slots as they were.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [PropertyOrderAttribute(37)]
        public SurveyProperty Note38
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[37];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[37];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note39 uses slot 38 and order 38. A null item yields a null read and an ignored write,
        /// as throughout the class.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(38)]
        public SurveyProperty Note39
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[38];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[38];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note40 uses slot 39 and order 39. It is the fortieth entry, with three more slots after
        /// it.
        /// </summary>
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(39)]
        public SurveyProperty Note40
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[39];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[39];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note41 uses slot 40 and order 40. The StringCollectionEditor registration and the
        /// description key are the same as on Note1.
        /// </summary>
        [PropertyOrderAttribute(40)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note41
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[40];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[40];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note42 uses slot 41 and order 41, one below the last slot this class reaches.
        /// </summary>
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        [PropertyOrderAttribute(41)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        public SurveyProperty Note42
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[41];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[41];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
        /// <summary>
        /// Note43 is the last property, using slot 42 and order 42. It covers the 43rd array
        /// element, the highest index this class reaches, so any entries past index 42 have no
        /// property here.
        /// </summary>
        [PropertyOrderAttribute(42)]
        [System.ComponentModel.Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
        [GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
        public SurveyProperty Note43
        {
            get
            {
                bool hasValue;
                SurveyFieldNoteExp item;
                SurveyProperty result = null;
                item = this[42];
                hasValue = item == null;
                if (!hasValue)
                {
                    result = item.Note;
                }
                return result;
            }
            // Setting Note43 when there is no item at index 42 has no effect, the same as for
            // every other note.
            set
            {
                bool hasValue;
                SurveyFieldNoteExp item = this[42];
                hasValue = item == null;
                if (!hasValue)
                {
                    item.Note = value;
                }
            }
        }
    }
}
