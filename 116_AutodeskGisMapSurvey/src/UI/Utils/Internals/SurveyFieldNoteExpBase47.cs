/*
 * Exposes the base class's field-note entries as 47 separately named SurveyProperty properties,
 * each tagged with editor, order and description attributes for use in a property grid. The
 * constructor passes the SurveyFieldNoteExp array to the base class. After that, each property
 * NoteK reaches slot K-1 through the inherited indexer and reads or writes only that entry's Note.
 * When the indexer yields null for a slot, the getter returns null and the setter does nothing.
 * The class keeps no state of its own, so every read and write goes straight to the
 * SurveyFieldNoteExp objects held by the base.
 */
using System.ComponentModel;

using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.UI;
using Autodesk.Gis.Map.Survey.UI.Utils;
using System.Drawing.Design;


namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
	/// <summary>
	/// LayoutKind.Auto lets the runtime choose the field layout, and CharSet.Auto only affects
	/// string marshaling. The class declares no fields, so all data it touches lives in the base
	/// class's entries.
	/// </summary>
	[global::System.Runtime.InteropServices.StructLayout(global::System.Runtime.InteropServices.LayoutKind.Auto, CharSet = global::System.Runtime.InteropServices.CharSet.Auto)]
	internal class SurveyFieldNoteExpBase47 : SurveyFieldNoteExpBase
	{
		/// <summary>
		/// Hands the caller's array to the base unchanged, with no length or null check here.
		/// Whether a short array gives null slots or an error for a high NoteK is decided by the
		/// base indexer.
		/// </summary>
		public SurveyFieldNoteExpBase47(SurveyFieldNoteExp[] fieldNotes)
			: base(fieldNotes)
		{
		}

		/// <summary>
		/// Note1 is slot 0, and its PropertyOrder value 0 equals the index it passes to this[]. The
		/// same pairing holds for every later NoteK, which uses order K-1 and slot K-1.
		/// StringCollectionEditor is registered as the UITypeEditor, so a property grid edits the
		/// value through that editor rather than through plain text entry.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(0)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note1
		{
			// Reads through this[0] on every call instead of caching, so the result follows
			// whatever entry the base holds at slot 0 at that moment.
			get
			{
				// Starts as null, so a missing entry reads back as null instead of throwing.
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[0];
				// Covers the case where the indexer yields null for slot 0; the null set above is
				// then returned unchanged.
				if (item != null)
				{
					// Hands back whatever the entry's Note property returns, with no conversion in
					// this class.
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			// Writes to the same slot the getter reads, so Note1 reads back the value just set, as
			// far as the entry's Note setter keeps it.
			set
			{
				SurveyFieldNoteExp item = this[0];
				// With no entry at slot 0, the assignment is dropped silently: no exception is
				// raised and nothing is kept, so a later read still returns null.
				if (item != null)
				{
					// The value is not checked for null here, so clearing Note1 passes null
					// straight to the entry's Note setter.
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note2 reads and writes slot 1 and carries PropertyOrder(1), one more than Note1.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(1)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note2
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				// Index 1 is fixed in code, so reordering the base array changes which entry Note2
				// shows without any change in this class.
				SurveyFieldNoteExp item = this[1];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[1];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note3 uses slot 2 and order 2. Keep the order value and the index equal when editing, so
        /// that the K-1 rule keeps holding for every property.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(2)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note3
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[2];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[2];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note4 maps to this[3]. With a three-entry array it is the first property past the
        /// array's end, so its result there depends on what the base indexer returns for index 3.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(3)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note4
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[3];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[3];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note5 is slot 4 with PropertyOrder(4).
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(4)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note5
		{
			get
			{
				// Same null default as Note1: an absent entry reads back as null, not as an empty
				// property.
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[4];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[4];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note6 maps to this[5] and order 5.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(5)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note6
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[5];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[5];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note7 maps to this[6] and order 6.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(6)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note7
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[6];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[6];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note8 maps to this[7] and order 7.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(7)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note8
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				// Each access calls the indexer again, so the getter and the setter of Note8 may
				// see different entries if the base array changes between them.
				SurveyFieldNoteExp item = this[7];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[7];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note9 maps to this[8] and order 8.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(8)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note9
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[8];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[8];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note10 is the first two-digit name. Its slot is 9, one below the number in its name,
		/// like every other property here.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(9)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note10
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[9];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[9];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note11 maps to this[10] and order 10.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(10)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note11
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[10];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[10];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note12 maps to this[11] and order 11.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(11)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note12
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[11];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[11];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note13 maps to this[12] and order 12.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(12)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note13
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[12];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[12];
				// Setting Note13 when slot 12 is empty leaves no trace; a caller cannot tell from
				// this setter that the write was dropped.
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note14 maps to this[13] and order 13.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(13)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note14
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[13];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[13];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note15 maps to this[14] and order 14.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(14)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note15
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[14];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[14];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note16 maps to this[15] and order 15.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(15)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note16
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[15];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[15];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note17 maps to this[16] and order 16.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(16)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note17
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[16];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[16];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note18 maps to this[17] and order 17.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(17)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note18
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[17];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[17];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note19 maps to this[18] and order 18.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(18)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note19
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[18];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[18];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note20 maps to this[19] and order 19.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(19)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note20
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[19];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[19];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note21 maps to this[20] and order 20.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(20)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note21
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				// For example, with a 21-entry array, index 20 is its last element, so Note21 is
				// the last property backed by an array element.
				SurveyFieldNoteExp item = this[20];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[20];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note22 maps to this[21] and order 21.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(21)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note22
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[21];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[21];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note23 maps to this[22] and order 22.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(22)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note23
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[22];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[22];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note24 maps to this[23] and order 23. Its description key is the same
		/// SurveyFieldNoteDesc used by every property, so all 47 share one description.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(23)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note24
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[23];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[23];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note25 maps to this[24] and order 24.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(24)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note25
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[24];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[24];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note26 maps to this[25] and order 25.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(25)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note26
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[25];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[25];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note27 maps to this[26] and order 26.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(26)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note27
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[26];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[26];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note28 maps to this[27] and order 27.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(27)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note28
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[27];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[27];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note29 maps to this[28] and order 28.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(28)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note29
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[28];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[28];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note30 maps to this[29] and order 29.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(29)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note30
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[29];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				// The setter looks up slot 29 again instead of reusing anything from the getter,
				// so it acts on the entry present at the time of the write.
				SurveyFieldNoteExp item = this[29];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note31 maps to this[30] and order 30.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(30)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note31
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[30];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[30];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note32 maps to this[31] and order 31.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(31)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note32
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[31];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[31];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note33 maps to this[32] and order 32.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(32)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note33
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[32];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[32];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note34 maps to this[33] and order 33.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(33)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note34
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[33];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[33];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note35 maps to this[34] and order 34.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(34)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note35
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[34];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[34];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note36 maps to this[35] and order 35.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(35)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note36
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[35];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[35];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note37 maps to this[36] and order 36.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(36)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note37
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[36];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[36];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note38 maps to this[37] and order 37.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(37)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note38
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[37];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[37];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note39 maps to this[38] and order 38.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(38)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note39
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[38];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[38];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note40 maps to this[39] and order 39.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(39)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note40
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[39];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[39];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note41 maps to this[40] and order 40.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(40)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note41
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[40];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[40];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note42 maps to this[41] and order 41.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(41)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note42
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[41];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[41];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note43 maps to this[42] and order 42.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(42)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note43
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[42];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[42];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note44 maps to this[43] and order 43.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(43)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note44
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[43];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[43];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note45 maps to this[44] and order 44.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(44)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note45
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[44];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[44];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

		/// <summary>
		/// Note46 maps to this[45] and order 45.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(45)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note46
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				SurveyFieldNoteExp item = this[45];
				if (item != null)
				{
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[45];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}

        /// <summary>
        /// Note47 is the highest slot this class exposes: index 46, order 46. Entries at index 47
        /// or above in the array passed to the constructor have no property here.
        /// </summary>
        [Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(46)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note47
		{
			get
			{
				SurveyProperty geocoordCoordinateSystem = null;
				// For example, with a 47-entry array, index 46 is its last element, and a shorter
				// array leaves this slot to whatever the base indexer returns.
				SurveyFieldNoteExp item = this[46];
				if (item != null)
				{
					// As in every getter, only the entry's Note is exposed; no other member of
					// SurveyFieldNoteExp is read in this class.
					geocoordCoordinateSystem = item.Note;
				}
				return geocoordCoordinateSystem;
			}
			set
			{
				SurveyFieldNoteExp item = this[46];
				// A null entry at slot 46 makes the write a no-op, matching the handling in every
				// other setter.
				if (item != null)
				{
					item.Note = value;
				}
			}
		}
	}
}
