/*
 * Exposes up to twenty-five field-note entries held by the base class as separately named
 * properties, so that each entry's Note can be shown and edited on its own. The constructor hands
 * the entry array to the base, and every NoteN property reads and writes through the base indexer
 * at position N minus one. A getter returns null when the indexer yields null for its position. A
 * setter drops the value in that case. Each property's PropertyOrder value equals its indexer
 * position, from 0 for Note1 to 24 for Note25.
 */
using Autodesk.Gis.Map.Survey;
using Autodesk.Gis.Map.Survey.Resource;
using Autodesk.Gis.Map.Survey.UI.Utils;
using System.ComponentModel;
using System.Drawing.Design;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
	/// <summary>
	/// Adds no fields: every property is a view onto the base indexer, so a value set here changes
	/// the SurveyFieldNoteExp object the base holds and not a copy kept by this class.
	/// </summary>
	internal class SurveyFieldNoteExpBase25 : SurveyFieldNoteExpBase
	{
		/// <summary>
		/// The Editor attribute points a design-time grid at StringCollectionEditor for this value.
		/// All twenty-five properties use the same description key, so every NoteN shows the same
		/// description text.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(0)]
		public SurveyProperty Note1
		{
			// For Note1 the position is 0, and the same rule holds for every property: Note7 reads
			// position 6 and Note25 reads position 24.
			get
			{
				SurveyProperty note;
				// Holding the indexer result in a local means the null test and the Note read use
				// the same object, with a single indexer call per read.
				SurveyFieldNoteExp item = base[0];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					// An empty slot reads back as null, so a caller cannot tell an empty slot from
					// an entry whose own Note is null.
					note = null;
				}
				return note;
			}
			// Assigns only to the Note of an existing entry and never creates a
			// SurveyFieldNoteExp, so a value given to an empty slot is lost without an error.
			set
			{
				// Unlike the getter, the setter calls the indexer twice, once for the test and
				// once for the assignment.
				if (base[0] != null)
				{
					base[0].Note = value;
				}
			}
		}

		/// <summary>
		/// The array goes straight to the base constructor, and this class keeps no reference of
		/// its own. Which NoteN properties have an entry behind them depends on what the base
		/// indexer returns for positions 0 to 24.
		/// </summary>
		public SurveyFieldNoteExpBase25(SurveyFieldNoteExp[] fieldNotes) : base(fieldNotes)
		{
		}

		/// <summary>
		/// Note2 uses order 1 and position 1, which keeps the one-less-than-the-name rule.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(1)]
		public SurveyProperty Note2
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[1];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[1] != null)
				{
					base[1].Note = value;
				}
			}
		}

		/// <summary>
		/// Note3 follows the same mapping: order 2 and position 2.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(2)]
		public SurveyProperty Note3
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[2];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[2] != null)
				{
					base[2].Note = value;
				}
			}
		}

		/// <summary>
		/// Worked case: Note4 has PropertyOrder(3), its getter reads base[3], and its setter writes
		/// base[3].Note.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(3)]
		public SurveyProperty Note4
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[3];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[3] != null)
				{
					base[3].Note = value;
				}
			}
		}

		/// <summary>
		/// Note5 maps to position 4. Assigning null here stores null in that entry's Note when the
		/// slot is filled.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(4)]
		public SurveyProperty Note5
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[4];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[4] != null)
				{
					base[4].Note = value;
				}
			}
		}

		/// <summary>
		/// The attributes are listed in a different order here, which carries no meaning in C#.
		/// Note6 still uses order 5 and position 5.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(5)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		public SurveyProperty Note6
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[5];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[5] != null)
				{
					base[5].Note = value;
				}
			}
		}

		/// <summary>
		/// Note7 uses order 6 and position 6.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(6)]
		public SurveyProperty Note7
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[6];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[6] != null)
				{
					base[6].Note = value;
				}
			}
		}

		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(7)]
		public SurveyProperty Note8
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[7];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[7] != null)
				{
					base[7].Note = value;
				}
			}
		}

		/// <summary>
		/// Note9 maps to order 8 and position 8.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(8)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		public SurveyProperty Note9
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[8];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[8] != null)
				{
					base[8].Note = value;
				}
			}
		}

		/// <summary>
		/// Note10 uses order 9 and position 9. Its order value is below Note11's 10, whatever order
		/// the names would sort in as text.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(9)]
		public SurveyProperty Note10
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[9];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[9] != null)
				{
					base[9].Note = value;
				}
			}
		}

		/// <summary>
		/// Note11 uses order 10 and position 10.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(10)]
		public SurveyProperty Note11
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[10];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[10] != null)
				{
					base[10].Note = value;
				}
			}
		}

		/// <summary>
		/// Note12 maps to order 11 and position 11.
		/// </summary>
		[PropertyOrder(11)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		public SurveyProperty Note12
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[11];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[11] != null)
				{
					base[11].Note = value;
				}
			}
		}

		/// <summary>
		/// Note13 maps to order 12 and position 12.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(12)]
		public SurveyProperty Note13
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[12];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[12] != null)
				{
					base[12].Note = value;
				}
			}
		}

		/// <summary>
		/// Note14 maps to order 13 and position 13.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(13)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		public SurveyProperty Note14
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[13];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[13] != null)
				{
					base[13].Note = value;
				}
			}
		}

		/// <summary>
		/// Note15 maps to order 14 and position 14.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(14)]
		public SurveyProperty Note15
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[14];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[14] != null)
				{
					base[14].Note = value;
				}
			}
		}

		/// <summary>
		/// Note16 maps to order 15 and position 15.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(15)]
		public SurveyProperty Note16
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[15];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[15] != null)
				{
					base[15].Note = value;
				}
			}
		}

		/// <summary>
		/// Note17 maps to order 16 and position 16.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(16)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note17
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[16];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[16] != null)
				{
					base[16].Note = value;
				}
			}
		}

		/// <summary>
		/// Note18 maps to order 17 and position 17.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(17)]
		public SurveyProperty Note18
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[17];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[17] != null)
				{
					base[17].Note = value;
				}
			}
		}

		/// <summary>
		/// Note19 maps to order 18 and position 18.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(18)]
		public SurveyProperty Note19
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[18];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[18] != null)
				{
					base[18].Note = value;
				}
			}
		}

		/// <summary>
		/// Note20 maps to order 19 and position 19.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(19)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		public SurveyProperty Note20
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[19];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[19] != null)
				{
					base[19].Note = value;
				}
			}
		}

		/// <summary>
		/// Note21 maps to order 20 and position 20.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(20)]
		public SurveyProperty Note21
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[20];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[20] != null)
				{
					base[20].Note = value;
				}
			}
		}

		/// <summary>
		/// Note22 maps to order 21 and position 21.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(21)]
		public SurveyProperty Note22
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[21];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[21] != null)
				{
					base[21].Note = value;
				}
			}
		}

		/// <summary>
		/// Note23 maps to order 22 and position 22.
		/// </summary>
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(22)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note23
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[22];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[22] != null)
				{
					base[22].Note = value;
				}
			}
		}

		/// <summary>
		/// Note24 maps to order 23 and position 23.
		/// </summary>
		[PropertyOrder(23)]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note24
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp item = base[23];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			set
			{
				if (base[23] != null)
				{
					base[23].Note = value;
				}
			}
		}

		/// <summary>
		/// Note25 is the last property: position 24 is the highest position any NoteN reads.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescriptionAttribute("SurveyFieldNoteDesc")]
		[PropertyOrder(24)]
		public SurveyProperty Note25
		{
			get
			{
				SurveyProperty note;
				// Reads position 24. For example, a set of ten entries leaves positions 10 to 24
				// to whatever the base indexer gives there.
				SurveyFieldNoteExp item = base[24];
				if (item != null)
				{
					note = item.Note;
				}
				else
				{
					note = null;
				}
				return note;
			}
			// The write goes to position 24, the same slot the getter reads.
			set
			{
				if (base[24] != null)
				{
					// The indexer is called again here to get the entry whose Note is assigned.
					base[24].Note = value;
				}
			}
		}
	}
}
