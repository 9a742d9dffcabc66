/*
 * Presents the note slots of a field-note expression collection as twenty-one separately named
 * properties, Note1 to Note21, for editing in a property grid with one row per note. It follows
 * the same pattern as the twenty-slot class, with one more property bound to index 20. Each getter
 * takes one slot from the base class indexer and returns its Note, or null when that slot is null;
 * each setter takes the same slot again and writes its Note only when the slot is non-null. No
 * state is kept here: the constructor hands its array to the base class, and every access goes
 * through the base indexer.
 */
using System.ComponentModel;
using System.Drawing.Design;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
	/// <summary>
	/// The number in each name is one more than both the index passed to the indexer and the
	/// PropertyOrder value, so Note1 maps to this[0] and order 0 and Note21 to this[20] and order
	/// 20; changing one of the three without the others breaks that mapping.
	/// </summary>
	internal class SurveyFieldNoteExpBase21 : SurveyFieldNoteExpBase
	{
		/// <summary>
		/// Note1 carries order 0, the lowest here; EditorAttribute names StringCollectionEditor as
		/// the UITypeEditor a property grid uses for it, and GlobalizedDescription gets the key
		/// SurveyFieldNoteDesc, shared by all twenty-one properties.
		/// </summary>
		[PropertyOrder(0)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note1
		{
			get
			{
				SurveyProperty note;
				// If the indexer returns null for index 0, the else branch is skipped and Note1
				// reads as null instead of throwing.
				SurveyFieldNoteExp surveyFieldNoteExp = this[0];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
			}
			set
			{
				// The setter fetches slot 0 anew instead of reusing an earlier get, so it writes
				// to the object the indexer returns at that moment.
				SurveyFieldNoteExp item = this[0];
				// With a null slot the assignment is dropped silently; no exception or flag tells
				// the caller, and Note1 keeps reading null.
				if (item != null)
				{
					item.Note = value;
				}
			}
		}
		/// <summary>
		/// Note2 uses this[1]; setting it changes the Note of that single slot and leaves the other
		/// twenty alone.
		/// </summary>
		[PropertyOrder(1)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note2
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[1];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note3 maps to index 2; the attribute order varies between properties, which has no
		/// effect in C#, so only the attribute arguments count.
		/// </summary>
		[PropertyOrder(2)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note3
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[2];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(3)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note4
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[3];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note5 uses index 4 and PropertyOrder 4.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(4)]
		public SurveyProperty Note5
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[4];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note6 maps to this[5]; the value passed in is not checked, so assigning null stores null
		/// as that slot's Note whenever the slot exists.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(5)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note6
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[5];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[PropertyOrder(6)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note7
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[6];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note8 uses index 7; its getter hands back the slot's Note as the member returns it, with
		/// no conversion here.
		/// </summary>
		[PropertyOrder(7)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note8
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[7];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[PropertyOrder(8)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note9
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[8];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note10 uses this[9]; a grid edit that sets this property on a null slot leaves no trace,
		/// since the setter neither stores nor reports the value.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(9)]
		public SurveyProperty Note10
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[9];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[PropertyOrder(10)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note11
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[10];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note12 maps to index 11 and order 11.
		/// </summary>
		[PropertyOrder(11)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note12
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[11];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[PropertyOrder(12)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note13
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[12];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
			}
			set
			{
				SurveyFieldNoteExp item = this[12];
				if (item != null)
				{
					item.Note = value;
				}
			}
		}
		/// <summary>
		/// Note14 uses this[13].
		/// </summary>
		[PropertyOrder(13)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note14
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[13];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(14)]
		public SurveyProperty Note15
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[14];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note16 maps to index 15; the getter's local is set on both branches, so the single
		/// return gives either null or the slot's Note.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(15)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note16
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[15];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[PropertyOrder(16)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		public SurveyProperty Note17
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[16];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note18 uses this[17] and PropertyOrder 17.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(17)]
		public SurveyProperty Note18
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[17];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(18)]
		public SurveyProperty Note19
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[18];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note20 uses index 19; in this class it is not the last property, unlike the twenty-slot
		/// layout.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(19)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note20
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[19];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// Note21 is the extra property of this class and uses this[20], the twenty-first slot; it
		/// follows the same null rules, so if the base indexer returns null there, reads give null
		/// and writes are dropped.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(20)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note21
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[20];
				if (surveyFieldNoteExp == null)
				{
					note = null;
				}
				else
				{
					note = surveyFieldNoteExp.Note;
				}
				return note;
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
		/// The array goes straight to the base constructor without a length or null check here, so
		/// nothing in this class ties the array length to its twenty-one properties.
		/// </summary>
		public SurveyFieldNoteExpBase21(SurveyFieldNoteExp[] a) : base(a)
		{
		}
	}
}
