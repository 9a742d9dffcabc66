/*
 * Exposes up to 45 field notes held by the base class as separate, numbered properties, so that a
 * property-grid style host can show and edit each note on its own row. Every NoteN property reads
 * or writes the Note of the item at slot N-1 through the base indexer and keeps no state of its
 * own. A slot whose item comes back null reads as null, and a write to it is dropped without
 * error. The item array goes straight to the base constructor, which owns the storage the indexer
 * reads from.
 */
using System.ComponentModel;
using System.ComponentModel.Design;

using Autodesk.Gis.Map.Survey.UI.Utils;
using Autodesk.Gis.Map.Survey.Resource;
using Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
    /// <summary>
    /// Adds no fields, so every value shown here comes from and goes back to the SurveyFieldNoteExp
    /// items reached through the base indexer. The number of properties, 45, is fixed by the
    /// declarations below, whatever the length of the array passed in.
    /// </summary>
    internal class SurveyFieldNoteExpBase45 : SurveyFieldNoteExpBase
    {
        /// <summary>
        /// Passes the caller's array to the base class unchanged. What the base does with a null or
        /// short array is decided there, not here.
        /// </summary>
        public SurveyFieldNoteExpBase45( SurveyFieldNoteExp[] items ) : base( items ) {}

        /// <summary>
        /// Note1 is the model the other 44 properties copy. PropertyOrder carries the same number
        /// as the indexer slot read below, 0 here, so the two must be changed together.
        /// GlobalizedDescription is given the resource key "SurveyFieldNoteDesc", which every note
        /// property in this class shares. The standard EditorAttribute names StringCollectionEditor
        /// as the UITypeEditor a property grid opens for this value.
        /// </summary>
        [PropertyOrder( 0 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note1
        {
            get
            {
                // Reads slot 0 through the base indexer on each call. Nothing is cached, so a
                // change to the underlying item shows up on the next read.
                SurveyFieldNoteExp value = this[0];
                // Starts at null so that a missing item yields null rather than an exception in
                // the property grid.
                SurveyProperty rtn = null;
                // Only a non-null item has its Note read. For an empty slot the getter returns the
                // null set above.
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            // A write to a slot whose item is null does nothing and gives the caller no sign that
            // it was lost. The incoming value is not checked, so assigning null clears the item's
            // Note.
            set { SurveyFieldNoteExp item = this[0]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note2 maps to slot 1 and to order 1. The number in the property name is always one more
        /// than the slot and order numbers.
        /// </summary>
        [PropertyOrder( 1 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note2
        {
            get
            {
                // Same read path as Note1, but against slot 1. If slot 1 holds no item, the null
                // default is returned.
                SurveyFieldNoteExp value = this[1];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            // A null item at slot 1 makes this assignment a no-op. Otherwise it replaces that
            // item's Note reference.
            set { SurveyFieldNoteExp item = this[1]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note3 maps to slot 2 and to order 2. Like every property here, it uses the shared
        /// description key and the collection editor.
        /// </summary>
        [PropertyOrder( 2 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note3
        {
            get
            {
                SurveyFieldNoteExp value = this[2];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[2]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note4 maps to slot 3 and to order 3. Its getter and setter apply the same null rule to
        /// item 3 as Note1 does to item 0.
        /// </summary>
        [PropertyOrder( 3 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note4
        {
            get
            {
                SurveyFieldNoteExp value = this[3];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[3]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note5 maps to slot 4 and to order 4. Reading it does not depend on Note1 to Note4 having
        /// items; each slot is checked on its own.
        /// </summary>
        [PropertyOrder( 4 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note5
        {
            get
            {
                SurveyFieldNoteExp value = this[4];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[4]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note6 maps to slot 5 and to order 5. When changing one of these blocks, keep the name,
        /// the indexer argument and the order number in step.
        /// </summary>
        [PropertyOrder( 5 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note6
        {
            get
            {
                SurveyFieldNoteExp value = this[5];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[5]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note7 maps to slot 6 and to order 6. Nothing is shared between properties apart from the
        /// base indexer.
        /// </summary>
        [PropertyOrder( 6 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note7
        {
            get
            {
                SurveyFieldNoteExp value = this[6];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[6]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note8 maps to slot 7 and to order 7. An empty slot here reads as null and ignores
        /// writes, just like the slots before it.
        /// </summary>
        [PropertyOrder( 7 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note8
        {
            get
            {
                SurveyFieldNoteExp value = this[7];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[7]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note9 maps to slot 8 and to order 8. The setter passes the value on as it is, including
        /// null.
        /// </summary>
        [PropertyOrder( 8 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note9
        {
            get
            {
                SurveyFieldNoteExp value = this[8];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[8]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note10 maps to slot 9 and to order 9. It is the first two-digit name; its indexer
        /// argument is still one less, 9.
        /// </summary>
        [PropertyOrder( 9 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note10
        {
            get
            {
                SurveyFieldNoteExp value = this[9];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[9]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note11 maps to slot 10 and to order 10. It uses the same description key, so its help
        /// text matches the other notes.
        /// </summary>
        [PropertyOrder( 10 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note11
        {
            get
            {
                SurveyFieldNoteExp value = this[10];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[10]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note12 maps to slot 11 and to order 11. Each read fetches item 11 again rather than
        /// using a stored copy.
        /// </summary>
        [PropertyOrder( 11 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note12
        {
            get
            {
                SurveyFieldNoteExp value = this[11];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[11]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note13 maps to slot 12 and to order 12. A null item at slot 12 gives null on read and
        /// drops the value on write.
        /// </summary>
        [PropertyOrder( 12 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note13
        {
            get
            {
                SurveyFieldNoteExp value = this[12];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[12]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note14 maps to slot 13 and to order 13. Its editor declaration is the same as on every
        /// other note property.
        /// </summary>
        [PropertyOrder( 13 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note14
        {
            get
            {
                SurveyFieldNoteExp value = this[13];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[13]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note15 maps to slot 14 and to order 14. The setter checks only the item for null, never
        /// the value being assigned.
        /// </summary>
        [PropertyOrder( 14 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note15
        {
            get
            {
                SurveyFieldNoteExp value = this[14];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[14]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note16 maps to slot 15 and to order 15. It follows the same name-minus-one rule: 16
        /// becomes slot 15.
        /// </summary>
        [PropertyOrder( 15 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note16
        {
            get
            {
                SurveyFieldNoteExp value = this[15];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[15]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note17 maps to slot 16 and to order 16. The item at slot 16 is read fresh on each get
        /// and set.
        /// </summary>
        [PropertyOrder( 16 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note17
        {
            get
            {
                SurveyFieldNoteExp value = this[16];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[16]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note18 maps to slot 17 and to order 17. When the item is missing, the getter's null
        /// default is what the grid receives.
        /// </summary>
        [PropertyOrder( 17 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note18
        {
            get
            {
                SurveyFieldNoteExp value = this[17];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[17]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note19 maps to slot 18 and to order 18. Writes go straight to the Note of item 18 when
        /// that item exists.
        /// </summary>
        [PropertyOrder( 18 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note19
        {
            get
            {
                SurveyFieldNoteExp value = this[18];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[18]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note20 maps to slot 19 and to order 19. Its description and editor are the same as on
        /// the notes before it.
        /// </summary>
        [PropertyOrder( 19 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note20
        {
            get
            {
                SurveyFieldNoteExp value = this[19];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[19]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note21 maps to slot 20 and to order 20. As with the others, an unset slot is handled
        /// here without an exception.
        /// </summary>
        [PropertyOrder( 20 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note21
        {
            get
            {
                SurveyFieldNoteExp value = this[20];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[20]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note22 maps to slot 21 and to order 21. The getter and setter both depend only on what
        /// the base indexer returns for 21.
        /// </summary>
        [PropertyOrder( 21 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note22
        {
            get
            {
                SurveyFieldNoteExp value = this[21];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[21]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note23 maps to slot 22 and to order 22. Assigning null through it clears the item's Note
        /// when the item is present.
        /// </summary>
        [PropertyOrder( 22 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note23
        {
            get
            {
                SurveyFieldNoteExp value = this[22];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[22]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note24 maps to slot 23 and to order 23. Its order number keeps it directly after Note23
        /// and before Note25.
        /// </summary>
        [PropertyOrder( 23 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note24
        {
            get
            {
                SurveyFieldNoteExp value = this[23];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[23]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note25 maps to slot 24 and to order 24. An absent item at 24 makes the property read
        /// null and ignore edits.
        /// </summary>
        [PropertyOrder( 24 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note25
        {
            get
            {
                SurveyFieldNoteExp value = this[24];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[24]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note26 maps to slot 25 and to order 25. This block uses the same null check as Note1.
        /// </summary>
        [PropertyOrder( 25 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note26
        {
            get
            {
                SurveyFieldNoteExp value = this[25];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[25]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note27 maps to slot 26 and to order 26. Nothing is stored locally; the item at slot 26
        /// holds the value.
        /// </summary>
        [PropertyOrder( 26 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note27
        {
            get
            {
                SurveyFieldNoteExp value = this[26];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[26]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note28 maps to slot 27 and to order 27. Its getter's local is named value but is only
        /// the fetched item, not the setter's value.
        /// </summary>
        [PropertyOrder( 27 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note28
        {
            get
            {
                SurveyFieldNoteExp value = this[27];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[27]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note29 maps to slot 28 and to order 28. Writing through it changes item 28 directly,
        /// with no change notification raised here.
        /// </summary>
        [PropertyOrder( 28 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note29
        {
            get
            {
                SurveyFieldNoteExp value = this[28];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[28]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note30 maps to slot 29 and to order 29. Here too the name is one more than the slot: 30
        /// becomes 29.
        /// </summary>
        [PropertyOrder( 29 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note30
        {
            get
            {
                SurveyFieldNoteExp value = this[29];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[29]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note31 maps to slot 30 and to order 30. The null item rule is unchanged for this slot.
        /// </summary>
        [PropertyOrder( 30 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note31
        {
            get
            {
                SurveyFieldNoteExp value = this[30];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[30]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note32 maps to slot 31 and to order 31. It shares the description key
        /// "SurveyFieldNoteDesc" with every other note.
        /// </summary>
        [PropertyOrder( 31 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note32
        {
            get
            {
                SurveyFieldNoteExp value = this[31];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[31]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note33 maps to slot 32 and to order 32. Reads and writes reach item 32 only through the
        /// base indexer.
        /// </summary>
        [PropertyOrder( 32 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note33
        {
            get
            {
                SurveyFieldNoteExp value = this[32];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[32]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note34 maps to slot 33 and to order 33. A missing item makes the setter return without
        /// effect.
        /// </summary>
        [PropertyOrder( 33 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note34
        {
            get
            {
                SurveyFieldNoteExp value = this[33];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[33]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note35 maps to slot 34 and to order 34. Its editor is the StringCollectionEditor used by
        /// every note property.
        /// </summary>
        [PropertyOrder( 34 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note35
        {
            get
            {
                SurveyFieldNoteExp value = this[34];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[34]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note36 maps to slot 35 and to order 35. The getter yields the item's Note or null, and
        /// nothing else.
        /// </summary>
        [PropertyOrder( 35 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note36
        {
            get
            {
                SurveyFieldNoteExp value = this[35];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[35]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note37 maps to slot 36 and to order 36. Keep the order number equal to the indexer
        /// argument if this block is edited.
        /// </summary>
        [PropertyOrder( 36 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note37
        {
            get
            {
                SurveyFieldNoteExp value = this[36];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[36]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note38 maps to slot 37 and to order 37. Item 37 is fetched again on every access.
        /// </summary>
        [PropertyOrder( 37 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note38
        {
            get
            {
                SurveyFieldNoteExp value = this[37];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[37]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note39 maps to slot 38 and to order 38. A null item at 38 reads as null and absorbs
        /// writes.
        /// </summary>
        [PropertyOrder( 38 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note39
        {
            get
            {
                SurveyFieldNoteExp value = this[38];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[38]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note40 maps to slot 39 and to order 39. The value is handed to item 39 unchanged when
        /// that item exists.
        /// </summary>
        [PropertyOrder( 39 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note40
        {
            get
            {
                SurveyFieldNoteExp value = this[39];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[39]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note41 maps to slot 40 and to order 40. It repeats the same attribute set as the other
        /// notes.
        /// </summary>
        [PropertyOrder( 40 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note41
        {
            get
            {
                SurveyFieldNoteExp value = this[40];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[40]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note42 maps to slot 41 and to order 41. Its behavior depends only on item 41.
        /// </summary>
        [PropertyOrder( 41 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note42
        {
            get
            {
                SurveyFieldNoteExp value = this[41];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[41]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note43 maps to slot 42 and to order 42. The same null default and silent-write rules
        /// apply.
        /// </summary>
        [PropertyOrder( 42 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note43
        {
            get
            {
                SurveyFieldNoteExp value = this[42];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[42]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note44 maps to slot 43 and to order 43. It is the second-to-last slot this class
        /// exposes.
        /// </summary>
        [PropertyOrder( 43 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note44
        {
            get
            {
                SurveyFieldNoteExp value = this[43];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            set { SurveyFieldNoteExp item = this[43]; if ( item != null ) item.Note = value; }
        }

        /// <summary>
        /// Note45 maps to slot 44 and to order 44, the highest slot and order this class uses. An
        /// array entry beyond index 44 has no property here and is never shown through this class.
        /// </summary>
        [PropertyOrder( 44 ), GlobalizedDescription( "SurveyFieldNoteDesc" ), Editor( typeof( StringCollectionEditor ), typeof( System.Drawing.Design.UITypeEditor ) )]
        public SurveyProperty Note45
        {
            get
            {
                // Reads slot 44, the last index any property in this class passes to the base
                // indexer.
                SurveyFieldNoteExp value = this[44];
                SurveyProperty rtn = null;
                if ( value != null )
                    rtn = value.Note;
                return rtn;
            }
            // Like every setter here, this drops the value when the item at slot 44 is null.
            set { SurveyFieldNoteExp item = this[44]; if ( item != null ) item.Note = value; }
        }
    }
}
