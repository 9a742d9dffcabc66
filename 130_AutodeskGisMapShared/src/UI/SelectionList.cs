using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;

namespace Autodesk.Gis.Map.Shared.UI
{
    /// <summary>
    /// Wraps an element with a selection/unselection property.
    /// This allows a list containing SelectionItems to be used in a checkbox multi-selection
    /// control.
    /// 
    /// This class is not thread-safe.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class SelectionItem<T> : INotifyPropertyChanged
    {
        bool _isSelected;

        T _item;

        /// <summary>
        /// Gets or sets whether the wrapped item is selected
        /// </summary>
        public bool IsSelected
        {
            get { return _isSelected; }
            set
            {
                // Assigning the current value raises nothing. On a change, PropertyChanged fires
                // before SelectionChanged.
                if (value == _isSelected)
                    return;
                _isSelected = value;
                OnPropertyChanged("IsSelected");
                OnSelectionChanged();
            }
        }

        /// <summary>
        /// Gets the item in the list that is wrapped by this selection item
        /// </summary>
        public T Item { get { return _item; } }

        /// <summary>
        /// Gets the item in the list that is wrapped by this selection item
        /// </summary>
        public T Element { get { return _item; } }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="item">Item to wrap.</param>
        public SelectionItem(T item) : this(false, item) { }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="selected">Initial value for the selection</param>
        /// <param name="item">Item to wrap</param>
        public SelectionItem(bool selected, T item)
        {
            // Setting the initial state here raises no events.
            _isSelected = selected;
            _item = item;
        }

        private void OnSelectionChanged()
        {
            // The handler is copied first so an unsubscribe between the check and the call cannot
            // leave it null.
            var handler = SelectionChanged;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        /// <summary>
        /// Raised when a property on this object has a new value.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        private void OnPropertyChanged(string propertyName)
        {
            var handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }

        /// <summary>
        /// Raised whenever IsSelected property has been changed to a different value.
        /// </summary>
        public event System.EventHandler SelectionChanged;
    }

    /// <summary>
    /// Sorted order is kept only by Add(T). The constructor keeps the input order, and the
    /// inherited Add(SelectionItem&lt;T&gt;) and Insert place items as given.
    /// </summary>
    public class SelectionList<T> : ObservableCollection<SelectionItem<T>>
        where T : IComparable<T>
    {
        /// <summary>
        /// Gets the items which are currently selected
        /// </summary>
        public IEnumerable<T> SelectedItems
        {
            get
            {
                // The query is deferred: each enumeration reflects the current selection state.
                return from x in this
                       where x.IsSelected
                       select x.Item;
            }
        }

        /// <summary>
        /// Gets all items (selected and unselected)
        /// </summary>
        public IEnumerable<T> AllItems
        {
            get
            {
                return from x in this
                       select x.Item;
            }
        }

        public SelectionList(IEnumerable<T> col) :
            base(toSelectionItemEnumerable(col))
        {
        }

        /// <summary>
        /// Adds an item while maintaining order in the selection list
        /// </summary>
        public void Add(T item)
        {
            // This is a linear scan that assumes the list is already sorted. Equal items go after
            // existing ones: adding 3 to [1,3,3,5] inserts at index 3. A null item of reference
            // type throws at CompareTo.
            int index = 0;

            foreach (T i in this.AllItems)
            {
                if (item.CompareTo(i) < 0)
                    break;
                ++index;
            }
            this.Insert(index, new SelectionItem<T>(item));
        }

        /// <summary>
        /// Determines if the list contains the specified item
        /// </summary>
        public bool Contains(T item)
        {
            // Uses T's default equality, not CompareTo.
            return this.AllItems.Contains<T>(item);
        }

        /// <summary>
        /// Sets all items to be selected
        /// </summary>
        public void SelectAll()
        {
            // Only items whose state actually changes raise their events.
            foreach (SelectionItem<T> item in this)
                item.IsSelected = true;
        }

        /// <summary>
        /// Sets all items to be unselected
        /// </summary>
        public void UnselectAll()
        {
            foreach (SelectionItem<T> item in this)
                item.IsSelected = false;
        }

        /// <summary>
        /// Private helper function used to convert regular enumerable of items into
        /// an enumerable of selection items
        /// </summary>
        private static IEnumerable<SelectionItem<T>> toSelectionItemEnumerable(IEnumerable<T> items)
        {
            // The input is enumerated once and copied. Every item starts unselected. A null
            // collection throws.
            var result = new List<SelectionItem<T>>();
            foreach (T tItem in items)
            {
                var selItem = new SelectionItem<T>(tItem);
                result.Add(selItem);
            }

            return result;
        }
    }
}
