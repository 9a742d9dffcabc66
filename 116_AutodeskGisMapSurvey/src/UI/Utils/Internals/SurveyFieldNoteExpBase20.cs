/*
 * Presents the note slots of a field-note expression collection as twenty separately named
 * properties, Note1 to Note20, so that a property grid can list and edit each note on its own row.
 * Every getter asks the base class indexer for one slot and returns that slot's Note, or null when
 * the indexer returns null. Every setter asks for the same slot again and assigns its Note only
 * when the slot is non-null. The class holds no fields of its own: the array passed to the
 * constructor goes to the base class, and all reads and writes pass through its indexer.
 */
using Autodesk.Gis.Map.Survey.UI.Utils;
using System.ComponentModel;
using System.Drawing.Design;

namespace Autodesk.Gis.Map.Survey.UI.Utils.Internals
{
	/// <summary>
	/// Each property's index is one less than the number in its name and equals its PropertyOrder
	/// value, so Note1 uses this[0] with order 0 and Note20 uses this[19] with order 19; a new or
	/// renamed property must keep all three in step.
	/// </summary>
	internal class SurveyFieldNoteExpBase20 : SurveyFieldNoteExpBase
	{
		/// <summary>
		/// The EditorAttribute names StringCollectionEditor as the UITypeEditor a property grid
		/// opens for this value, and all twenty properties pass the same key, SurveyFieldNoteDesc,
		/// to GlobalizedDescription.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(0)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		public SurveyProperty Note1
		{
			get
			{
				SurveyProperty note;
				SurveyFieldNoteExp surveyFieldNoteExp = this[0];
				// A null slot gives a null result instead of a NullReferenceException, so reading
				// a position with no expression object behind it returns null.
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
				// The slot is looked up again on each set rather than kept from an earlier get, so
				// the value goes to the object the indexer returns at the moment of the
				// assignment.
				SurveyFieldNoteExp item = this[0];
				// When slot 0 is null the assigned value is discarded with no error or exception,
				// so a following read of Note1 still returns null.
				if (item != null)
				{
					item.Note = value;
				}
			}
		}
		/// <summary>
		/// Note2 traces to this[1]: with a non-null slot at index 1, setting Note2 replaces only
		/// that object's Note and touches no other slot.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(1)]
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
		/// The three attributes appear in a different order on different properties; C# attaches
		/// them the same way in any order, so only their arguments matter.
		/// </summary>
		[PropertyOrder(2)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		/// <summary>
		/// Note4 uses index 3 and PropertyOrder 3, one step past the values of Note3.
		/// </summary>
		[PropertyOrder(3)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		[PropertyOrder(4)]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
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
		/// Note6 maps to this[5]; its getter returns that slot's Note as the member gives it, with
		/// no conversion in this class.
		/// </summary>
		[PropertyOrder(5)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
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
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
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
		/// Note8 uses index 7; like every setter here it returns nothing and reports nothing, so a
		/// caller cannot tell a stored value from a dropped one through this property alone.
		/// </summary>
		[PropertyOrder(7)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		/// Note10 uses this[9] and PropertyOrder 9; its attributes list the description first but
		/// mean the same as on Note1.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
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
		/// <summary>
		/// Note13 is bound to index 12; a null value passed to the setter is stored as the slot's
		/// Note when the slot exists, since only the slot, not the value, is checked for null.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(12)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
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
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[PropertyOrder(13)]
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
		/// <summary>
		/// Note15 reads and writes index 14, the fifteenth slot.
		/// </summary>
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		/// <summary>
		/// Note17 maps to index 16 and PropertyOrder 16.
		/// </summary>
		[PropertyOrder(16)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		[PropertyOrder(17)]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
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
		/// <summary>
		/// Note19 uses this[18].
		/// </summary>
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
		/// Note20 is the last property and uses this[19], so slots at index 20 or above, if the
		/// base class holds any, have no property in this class.
		/// </summary>
		[Editor(typeof(StringCollectionEditor), typeof(UITypeEditor))]
		[GlobalizedDescription("SurveyFieldNoteDesc")]
		[PropertyOrder(19)]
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
		/// The array goes straight to the base constructor; this class adds no length or null
		/// check, so it does not compare the array length with its twenty properties.
		/// </summary>
		public SurveyFieldNoteExpBase20(SurveyFieldNoteExp[] a) : base(a)
		{
		}
	}
}
