using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;

namespace Autodesk.AutoCAD.Customization
{

	#region AscendingNameSorter
	/// <summary>
	/// Orders object types by DisplayName for the dialog lists.
	/// </summary>
	public class AscendingNameSorter : System.Collections.IComparer
	{
		public int Compare(object x, Object y)
		{
			ObjectType objType1 = x as ObjectType; // sort on what to display
			ObjectType objType2 = y as ObjectType;

			if (objType1 != null && objType2 != null)
			{
				System.IComparable compareObjType1 = objType1.DisplayName as System.IComparable;
				System.IComparable compareObjType2 = objType2.DisplayName as System.IComparable;

				// A null DisplayName on the first item throws here.
				return compareObjType1.CompareTo(compareObjType2);
			}
			else
			{
				// Any pair not made of two ObjectTypes reports less-than, so this ordering is not
				// symmetric for them.
				return -1;
			}
		}
	}
	#endregion

	#region ObjectTypeCollection
	/// <summary>
	/// Object types for either rollover tooltips or quick properties, chosen once by the
	/// constructor flag.
	/// </summary>
	public class ObjectTypeCollection : MenuGroupItemsCollection,
		System.Collections.Specialized.INotifyCollectionChanged
	{
		private bool _bIsRooloverTooltip = false;

		public ObjectTypeCollection(MenuGroup owner, bool isRolloverTooltip) : base(owner)
		{ _bIsRooloverTooltip = isRolloverTooltip; }

		// Returns true if this collection is for rollover tooltip, false if it is for quick properties
		public bool IsRooloverTooltip
		{
			get { return _bIsRooloverTooltip; }
		}

		#region For Dialog

		public event NotifyCollectionChangedEventHandler CollectionChanged;

		protected void OnCollectionChanged(NotifyCollectionChangedAction action)
		{
			if (CollectionChanged != null)
			{
				CollectionChanged(this, new NotifyCollectionChangedEventArgs(action));
			}
		}

		#endregion
		
		protected override void OnValidate(object value)
		{
			base.OnValidate(value);

			if (value is ObjectType == false)
			{
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
			}
		}

		protected override void OnInsertComplete(int idx, object o)
		{
			base.OnInsertComplete(idx, o);
			// Reset fires from here for every insertion path, which is why Add raises nothing
			// itself.
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}
		public void Add(ObjectType ObjectType)
		{
			//Bug#16143
			if (CustomizationSection.IsParsing || !this.Contains(ObjectType))
				List.Add(ObjectType);
		}

		public void Remove(int index)
		{
			// Remove the element at a specified index
			List.RemoveAt(index);
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}

		public void Remove(ObjectType element)
		{
			// Remove the element using the base method
			if (List.Contains(element))
			{
				// Reset is raised only when something was actually removed.
				List.Remove(element);
				this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
			}
		}

		protected override void OnClear()
		{
			base.OnClear();
		}

		protected override void OnClearComplete()
		{
			base.OnClearComplete();
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}

		// Because this class encapsulates a list with many Items, you have to
		// make an Item property using the Item keyword, as well as Insert and
		// IndexOf methods that correspond to the list Insert and IndexOf
		// methods, to enable your collection's users to work with the Item
		// property at run time.

		public ObjectType this[int index]
		{
			get { return ((ObjectType)List[index]); }
			set { List[index] = value; this.OnCollectionChanged(NotifyCollectionChangedAction.Reset); }
		}

		public void Insert(int index, ObjectType value)
		{
			// Insert an element into the collection at
			// the specified index.
			List.Insert(index, value);
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}

		public int IndexOf(ObjectType value)
		{
			// Return the index of the first occurrence of the
			// provided CustomizationElement with a specified value.  
			return (List.IndexOf(value));
		}

		public bool Contains(ObjectType value)
		{
			// If value is not of type CustomizationElement, this will return false.
			return (List.Contains(value));
		}

		public bool Contains(string className)
		{
			foreach (ObjectType obj in List)
			{
				// Class names match case-insensitively.
				if (string.Compare(obj.ClassName, className, true) == 0)
					return true;
			}
			return false;
		}

		public void CopyTo(ObjectType[] array, int index)
		{
			// Copy the entire List to a compatible one-dimensional
			// Array, starting at the specified index of the target
			// array.  
			List.CopyTo(array, index);
		}

		/// <summary>
		/// Rejects any source that is not an ObjectType; an insertBefore of another type is treated
		/// as absent.
		/// </summary>
		public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
		{
			ObjectType objTypeToClone = source as ObjectType;
			ObjectType objTypeInsertBefore = insertBefore as ObjectType;

			if (objTypeToClone == null)
			{
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
			}

			return this.Clone(objTypeToClone, objTypeInsertBefore);
		}

		public ObjectType Clone(ObjectType sourceObjectType, ObjectType insertBefore)
		{
			int indexToInsertAt = -1;

			if (insertBefore != null)
				indexToInsertAt = this.IndexOf(insertBefore);

			// The new type inherits this collection's tooltip flag so its properties land in the
			// matching kind of list.
			ObjectType newObjectType = new ObjectType(this.Owner, sourceObjectType, IsRooloverTooltip);

			foreach (ObjectPropertyBase op in sourceObjectType.PropCollection)
			{
				// clone the property
				newObjectType.GetPropertyCollection().Clone(op, null);
			}

			foreach (ObjectSubtype subtype in sourceObjectType.SubtypeList)
			{
				// Each subtype is rebuilt under the new type, then gets its own clones of the
				// source subtype's properties.
				ObjectSubtype newSubType = new ObjectSubtype(Owner, subtype.ClassName, subtype.DisplayName, subtype.GUID, newObjectType);

				foreach (ObjectPropertyBase op in subtype.PropCollection)
				{
					// clone the property
					newSubType.GetPropertyCollection().Clone(op, null);
				}

				// attach subtype to property
				newObjectType.SubtypeList.Add(newSubType);
			}

			ObjectTypeCollection otc = null;

			if (IsRooloverTooltip)
			{
				otc = this.Owner.RolloverTooltipObjectTypes;
			}
			else
			{
				otc = this.Owner.QuickPropertiesObjectTypes;
			}

			// Inserts only at a valid position; otherwise appends, e.g. an index of -1 or 5 in a
			// 3-item list goes to the end.
			if (indexToInsertAt > -1 && indexToInsertAt < otc.Count)
			{
				// The clone goes into the owner's collection of the same kind, found by the
				// tooltip flag, not necessarily this instance.
				otc.Insert(indexToInsertAt, newObjectType);
			}
			else
			{
				otc.Add(newObjectType);
			}

			return newObjectType;
		}

		public ObjectType FindWithName(string className)
		{
			foreach (ObjectType obj in List)
			{
				if (string.Compare(obj.ClassName, className, true) == 0)
					return obj;
			}
			return null;
		}

		/// <summary>
		/// Collects into the caller's list, without removing anything, each type or subtype whose
		/// properties are all Standard; returns whether any were found.
		/// </summary>
		public bool ObjectTypesWithNoProperties(ArrayList objectTypesToRemoveList)
		{
			bool bTypeRemoved = false;

			foreach (ObjectType ot in List)
			{
				// skip the generic AcDbEntity object type
				if (ot.ClassName.CompareTo("AcDbEntity") == 0)
				{
					continue;
				}

				// A type with subtypes is judged only by its subtypes, never by its own
				// properties.
				if (ot.SubtypeList.Count == 0)
				{
					PropertyCollection pc = ot.PropCollection as PropertyCollection;
					if (pc != null && !pc.AnyPropsSelected())
					{
						bTypeRemoved = true;
						objectTypesToRemoveList.Add(ot);
					}
				}
				else
				{
					foreach (ObjectSubtype st in ot.SubtypeList)
					{
						PropertyCollection pc = st.PropCollection as PropertyCollection;
						if (pc != null && !pc.AnyPropsSelected())
						{
							bTypeRemoved = true;
							objectTypesToRemoveList.Add(st);
						}
					}
				}
			}
			return bTypeRemoved;
		}

		public void SortByDisplayName()
		{
			IComparer sorter = new AscendingNameSorter();
			// Sorts the inner list directly, so no OnValidate runs and no CollectionChanged is
			// raised.
			InnerList.Sort(sorter);
		}
		internal override void PostProcessCollection(MenuGroup owner)
		{
			base.PostProcessCollection(owner);
			foreach (ObjectType obj in List)
			{
				obj.PostProcess(owner);
			}
		}
	}
	#endregion
}
