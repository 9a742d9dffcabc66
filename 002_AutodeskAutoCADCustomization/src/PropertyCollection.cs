using System;
using System.Collections.Specialized;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
using System.Windows;

namespace Autodesk.AutoCAD.Customization
{
	#region PropertyCollection

	/// <summary>
	/// Collection of quick-view properties and categories owned by either an object type or a
	/// property category; raises Reset for every change so a bound dialog reloads the whole list.
	/// </summary>
	public class PropertyCollection : CustomizationCollection,
		System.Collections.Specialized.INotifyCollectionChanged
	{
		private ObjectPropertyBase _newProperty = null;

		public PropertyCollection(ObjectType owner)
			: base(owner)
		{ }

		public PropertyCollection(ObjectPropertyBase owner)
			: base(owner)
		{ }

		protected override void OnValidate(object value)
		{
			base.OnValidate(value);

			if (!(value is ObjectPropertyBase))
			{
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
			}
			else
			{
				// Remembered only until the next OnModified, which decides from its state whether
				// this change should mark the file as modified.
				_newProperty = value as ObjectPropertyBase;
			}
		}
		
		protected override void OnModified()
		{
			try
			{
				// bugfix: 16702
				// don't make the customization modified yet if the new property is set to
				// "standard" so the file won't be marked as modified
				if (_newProperty != null && _newProperty.state > 0 && !CustomizationSection.IsPopulatingQuickProperties)
				{
					base.OnModified();
				}
			}
			finally
			{
				// Cleared even when OnModified throws, so a stale property never decides a later
				// change.
				_newProperty = null;
			}
		}

		public void Add(ObjectPropertyBase objPropBase)
		{
			// While parsing, duplicates are kept as read from the file; otherwise an item already
			// present is silently ignored.
			if (CustomizationSection.IsParsing || !this.Contains(objPropBase))
			{
				//Bug #12223. Calling OnInsert so that an exception thrown there
				//keeps the behavior consistent between Add and Insert
				base.OnInsert(this.List.Count, objPropBase);
				// OnInsert runs first so that any exception it throws stops Add before the item
				// reaches the list, as Insert would.
				List.Add(objPropBase);
                this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
			}
		}

		public void Remove(int index)
		{
			// Remove (1) the element at a specified index
			List.RemoveAt(index);
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}

		public void Remove(ObjectPropertyBase element)
		{
			// Remove (2) the element using the base method
			if (Contains(element))
			{
				// The event raised here is followed by a second Reset below, so listeners see two
				// notifications for one removal.
				Remove(IndexOf(element));
			}
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}
		
		protected override void OnClear()
		{
			base.OnClear();
		}

		protected override void OnClearComplete()
		{
			// Listeners are told after the items have been removed.
			base.OnClearComplete();
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}

		// Because this class encapsulates a list with many Items, you have to
		// make an Item property using the Item keyword, as well as Insert and
		// IndexOf methods that correspond to the list Insert and IndexOf
		// methods, to enable your collection's users to work with the Item
		// property at run time.

		public ObjectPropertyBase this[int index]
		{
			get {return((ObjectPropertyBase) List[index]);}
			set {List[index] = value; this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);}
		}

		public void Insert(int index, ObjectPropertyBase value)
		{
			// Insert an element into the collection at
			// the specified index.
			List.Insert(index, value); 
			this.OnCollectionChanged(NotifyCollectionChangedAction.Reset);
		}

		public int IndexOf(ObjectPropertyBase value)
		{
			// Return the index of the first occurrence of the
			// provided CustomizationElement with a specified value.  
			return(List.IndexOf(value));
		}

		public bool Contains(ObjectPropertyBase value)
		{
			// If value is not of type CustomizationElement, this will return false.
			return(List.Contains(value));
		}

		public bool Contains(string name)
		{
			foreach (ObjectPropertyBase obj in List)
			{
				// Names match case-insensitively, so "Color" and "color" count as the same
				// property.
				if (string.Compare(obj.Name, name, true) == 0)
					return true;
			}
			return false;
		}

		public void CopyTo(ObjectPropertyBase[] array, int index)
		{
			// Copy the entire List to a compatible one-dimensional
			// Array, starting at the specified index of the target
			// array.  
			List.CopyTo(array, index);
		}

		public ObjectPropertyBase FindWithName(string name)
		{
			foreach (ObjectPropertyBase obj in List)
			{
				if (string.Compare(obj.Name, name, true) == 0)
					return obj;
			}
			return null;
		}

		/// <summary>
		/// Searches nested categories depth-first and returns the first match; a direct item
		/// matches only if its parent category has this id.
		/// </summary>
		public ObjectPropertyBase FindWithNameAndCatid(string name, int catid)
		{
			foreach (ObjectPropertyBase obj in List)
			{
				if (obj is ObjectPropertyCategory)
				{
					ObjectPropertyCategory cat = obj as ObjectPropertyCategory;
					if (cat != null && cat.PropertyList != null)
					{
						ObjectPropertyBase prop = cat.PropertyList.FindWithNameAndCatid(name, catid);
						if (prop != null)
						{
							return prop;
						}
					}
				}
				else if (obj.Parent is ObjectPropertyCategory)
				{
					ObjectPropertyCategory categoryParent = obj.Parent as ObjectPropertyCategory;
					if (categoryParent != null && categoryParent.categoryId == catid && string.Compare(obj.Name, name, true) == 0)
						return obj;
				}
			}
			return null;
		}

		public bool AnyPropsSelected()
		{
			foreach (ObjectPropertyBase obj in List)
			{
				// Any state other than Standard counts as selected, so an empty list returns
				// false.
				if (obj.state != ElementState.Standard)
					return true;
			}
			return false;
		}

		public ObjectPropertyBase FindWithGUID(string strGUID)
		{
			foreach (ObjectPropertyBase obj in List)
			{
				ObjectProperty prop = obj as ObjectProperty;
				if (prop != null && string.Compare(prop.guid, strGUID, true) == 0)
					return prop;
			}
			return null;
		}

		public ObjectPropertyBase Clone(ObjectPropertyBase sourceObjectProperty, ObjectPropertyBase insertBefore)
		{
			// With -1 (no insertBefore, or insertBefore not in this list) the constructors receive
			// no valid position.
			int indexToInsertAt = -1;
			ObjectPropertyBase newObject = null;

			if (insertBefore != null)
				indexToInsertAt = this.IndexOf(insertBefore);

			// Only ObjectProperty and ObjectPropertyCategory are cloned; any other source returns
			// null.
			if (sourceObjectProperty is ObjectProperty)
			{
				// The owner decides which constructor runs; an owner that is neither a category
				// nor an ObjectType fails the cast.
				if (Owner is ObjectPropertyCategory)
				{
					newObject = new ObjectProperty((ObjectProperty)sourceObjectProperty, (ObjectPropertyCategory)Owner, indexToInsertAt);
				}
				else
				{
					newObject = new ObjectProperty((ObjectProperty)sourceObjectProperty, (ObjectType)Owner, indexToInsertAt);
				}
			}
			else if (sourceObjectProperty is ObjectPropertyCategory)
			{
				ObjectPropertyCategory oPropToClone = sourceObjectProperty as ObjectPropertyCategory;
				ObjectPropertyCategory catNewObject = null;
				if (Owner is ObjectPropertyCategory)
				{
					catNewObject = new ObjectPropertyCategory(oPropToClone, (ObjectPropertyCategory)Owner, indexToInsertAt);
				}
				else
				{
					catNewObject = new ObjectPropertyCategory(oPropToClone, (ObjectType)Owner, indexToInsertAt);
				}
            	newObject = catNewObject;

				foreach (ObjectPropertyBase prop in oPropToClone.PropertyList)
				{
					// Children are cloned into the new category's own list, recursing through
					// nested categories.
					catNewObject.PropertyList.Clone(prop, null);
				}
			}

			return newObject;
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

		// Return the ObjectType associated with this collection.
		public ObjectType ObjectTypeInfo
		{
			get
			{
				// Assumes the owner's parent is an ObjectType; any other parent throws on the
				// cast.
				return ((ObjectType)this.Owner.Parent);
			}
		}

		private bool _intialized = false;
		public bool Initialized
		{
			get 
			{
				return _intialized;
			}
			set
			{
				_intialized = value;
			}
		}
		#endregion

	}
	#endregion

}
