/*
 * Exposes the entries of one SurveyFieldNoteExp array as 48 separate SurveyProperty properties,
 * Note1 through Note48, each bound to a fixed slot of the base class indexer. Every property goes
 * through this[n - 1] on each access and keeps no copy of its own, so a write lands in the
 * SurveyFieldNoteExp held at that slot. A slot that yields null reads back as null and ignores any
 * assignment without raising an error. Each property has the same description key and
 * StringCollectionEditor as its UITypeEditor, and a PropertyOrder value equal to its slot index.
 */
namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
	using System.Drawing.Design;
	using System.ComponentModel;


	/// <summary>
	/// Each property is fixed to one index, so this class only ever reaches slots 0 through 47,
	/// however many notes the base holds.
	/// </summary>
	class SurveyFieldNoteExpBase48 : SurveyFieldNoteExpBase
	{

		/// <summary>
		/// Passes the array to the base constructor and does nothing else. What each slot later
		/// yields, including for a null or short array, depends on how the base handles the array.
		/// </summary>
		public SurveyFieldNoteExpBase48(SurveyFieldNoteExp[] notes)
			: base(notes)
		{
		}

		/// <summary>
		/// Note1 uses slot 0. The rule for every property is its name's number minus one, which
		/// gives index 0 and PropertyOrder(0) here. EditorAttribute names StringCollectionEditor as
		/// the UITypeEditor that a property grid uses to edit the value.
		/// </summary>
		[PropertyOrder(0)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note1
		{
			// The result stays null unless slot 0 holds a note. A caller therefore gets null both
			// for an empty slot and for a note whose Note is null, and cannot tell the two apart.
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[0];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			// Writes into the note object already at slot 0 and never creates one. If the slot
			// yields null, the value is dropped silently and a later read still returns null.
			set
			{
				SurveyFieldNoteExp note = this[0];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note2 uses index 1 and PropertyOrder(1). Its read and write rules match Note1; only the
		/// slot differs.
		/// </summary>
		[PropertyOrder(1)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note2
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[1];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[1];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note3 uses index 2 (3 minus 1). If you edit the index or the PropertyOrder argument,
		/// keep the two equal, as every property here does.
		/// </summary>
		[PropertyOrder(2)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note3
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[2];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[2];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note4 uses index 3 and PropertyOrder(3).
		/// </summary>
		[PropertyOrder(3)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note4
		{
			// Each read looks up the slot again through the indexer instead of caching it, so it
			// shows whichever note the base holds at index 3 at that moment.
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[3];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[3];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note5 uses slot 4 and shares its description key and editor with all its siblings.
		/// </summary>
		[PropertyOrder(4)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note5
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[4];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[4];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note6 uses index 5. A null slot here makes Note6 read as null and ignore writes.
		/// </summary>
		[PropertyOrder(5)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note6
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[5];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[5];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note7 uses index 6 and PropertyOrder(6).
		/// </summary>
		[PropertyOrder(6)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note7
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[6];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[6];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note8 uses index 7 (8 minus 1).
		/// </summary>
		[PropertyOrder(7)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note8
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[7];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[7];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note9 uses index 8 and PropertyOrder(8).
		/// </summary>
		[PropertyOrder(8)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note9
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[8];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[8];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note10 is the first two-digit name. Its index is 9, not 10, because slots count from
		/// zero.
		/// </summary>
		[PropertyOrder(9)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note10
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[9];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[9];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note11 uses index 10, which is also its PropertyOrder argument.
		/// </summary>
		[PropertyOrder(10)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note11
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[10];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[10];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note12 uses index 11.
		/// </summary>
		[PropertyOrder(11)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note12
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[11];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[11];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note13 uses index 12 (13 minus 1).
		/// </summary>
		[PropertyOrder(12)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note13
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[12];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[12];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note14 uses index 13 and PropertyOrder(13).
		/// </summary>
		[PropertyOrder(13)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note14
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[13];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[13];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note15 uses index 14.
		/// </summary>
		[PropertyOrder(14)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note15
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[14];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[14];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note16 uses index 15.
		/// </summary>
		[PropertyOrder(15)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note16
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[15];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[15];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note17 uses index 16 (17 minus 1).
		/// </summary>
		[PropertyOrder(16)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note17
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[16];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[16];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note18 uses index 17 and PropertyOrder(17).
		/// </summary>
		[PropertyOrder(17)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note18
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[17];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[17];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note19 uses index 18.
		/// </summary>
		[PropertyOrder(18)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note19
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[18];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[18];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note20 uses index 19.
		/// </summary>
		[PropertyOrder(19)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note20
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[19];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			// Assigning null is passed on to the note at index 19 unchanged. The write is skipped
			// only when the slot is null, not when the value is null.
			set
			{
				SurveyFieldNoteExp note = this[19];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note21 uses index 20 and PropertyOrder(20).
		/// </summary>
		[PropertyOrder(20)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note21
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[20];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[20];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note22 uses index 21.
		/// </summary>
		[PropertyOrder(21)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note22
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[21];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[21];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note23 uses index 22 (23 minus 1).
		/// </summary>
		[PropertyOrder(22)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note23
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[22];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[22];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note24 uses index 23, the midpoint of the 0 to 47 range.
		/// </summary>
		[PropertyOrder(23)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note24
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[23];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[23];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note25 uses index 24 and PropertyOrder(24).
		/// </summary>
		[PropertyOrder(24)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note25
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[24];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[24];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note26 uses index 25.
		/// </summary>
		[PropertyOrder(25)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note26
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[25];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[25];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note27 uses index 26.
		/// </summary>
		[PropertyOrder(26)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note27
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[26];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[26];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note28 uses index 27 (28 minus 1).
		/// </summary>
		[PropertyOrder(27)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note28
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[27];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[27];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note29 uses index 28.
		/// </summary>
		[PropertyOrder(28)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note29
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[28];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[28];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note30 uses index 29 and PropertyOrder(29).
		/// </summary>
		[PropertyOrder(29)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note30
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[29];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[29];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note31 uses index 30.
		/// </summary>
		[PropertyOrder(30)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note31
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[30];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[30];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note32 uses index 31.
		/// </summary>
		[PropertyOrder(31)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note32
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[31];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			// The setter reads slot 31 independently of the getter, so a note placed at that index
			// after a read still receives the next assignment.
			set
			{
				SurveyFieldNoteExp note = this[31];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note33 uses index 32 (33 minus 1).
		/// </summary>
		[PropertyOrder(32)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note33
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[32];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[32];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note34 uses index 33 and PropertyOrder(33).
		/// </summary>
		[PropertyOrder(33)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note34
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[33];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[33];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note35 uses index 34.
		/// </summary>
		[PropertyOrder(34)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note35
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[34];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[34];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note36 uses index 35.
		/// </summary>
		[PropertyOrder(35)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note36
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[35];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[35];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note37 uses index 36 (37 minus 1).
		/// </summary>
		[PropertyOrder(36)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note37
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[36];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[36];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note38 uses index 37 and PropertyOrder(37).
		/// </summary>
		[PropertyOrder(37)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note38
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[37];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[37];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note39 uses index 38.
		/// </summary>
		[PropertyOrder(38)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note39
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[38];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[38];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note40 uses index 39.
		/// </summary>
		[PropertyOrder(39)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note40
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[39];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[39];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note41 uses index 40 (41 minus 1).
		/// </summary>
		[PropertyOrder(40)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note41
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[40];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[40];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note42 uses index 41 and PropertyOrder(41).
		/// </summary>
		[PropertyOrder(41)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note42
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[41];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[41];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note43 uses index 42.
		/// </summary>
		[PropertyOrder(42)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note43
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[42];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[42];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note44 uses index 43.
		/// </summary>
		[PropertyOrder(43)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note44
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[43];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[43];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note45 uses index 44 (45 minus 1).
		/// </summary>
		[PropertyOrder(44)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note45
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[44];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[44];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note46 uses index 45 and PropertyOrder(45).
		/// </summary>
		[PropertyOrder(45)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note46
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[45];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[45];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}

		/// <summary>
		/// Note47 uses index 46.
		/// </summary>
		[PropertyOrder(46)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note47
		{
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[46];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			set
			{
				SurveyFieldNoteExp note = this[46];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}


		/// <summary>
		/// Note48 uses index 47, the highest slot this class touches. Any entries the base holds
		/// beyond it have no property here.
		/// </summary>
		[PropertyOrder(47)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(Autodesk.Gis.Map.Survey.UI.Utils.StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note48
		{
			// Like every getter here, it returns the SurveyProperty held by the note at index 47
			// as is, or null when that slot yields nothing.
			get
			{
				SurveyProperty ret = null;
				SurveyFieldNoteExp note = this[47];
				if (note != null)
				{
					ret = note.Note;
				}
				return ret;
			}
			// This is the last setter. A value written here reaches the note at index 47 only if
			// the base yields a non-null entry for that slot.
			set
			{
				SurveyFieldNoteExp note = this[47];
				if (note != null)
				{
					note.Note = value;
				}
			}
		}
	}
}
