using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    /// <summary>
    /// A live view over the rule's shared symbol list that shows only the entries it accepts
    /// (symbols, labels, symbol labels). Every change writes through to the shared list, so the
    /// owning rule rebuilds its stored order.
    /// </summary>
    public abstract class SymbolInstanceFilterCollection : ICollection<SymbolInstanceViewModel>, INotifyPropertyChanged, INotifyCollectionChanged
    {
        private ObservableCollection<SymbolInstanceViewModel> _symbols;

        protected SymbolInstanceFilterCollection(ObservableCollection<SymbolInstanceViewModel> symbols)
        {
            _symbols = symbols ?? new ObservableCollection<SymbolInstanceViewModel>();
        }

        protected abstract bool Accepts(SymbolInstanceViewModel item);

        public event NotifyCollectionChangedEventHandler CollectionChanged;

        public event PropertyChangedEventHandler PropertyChanged;

        internal void OnCollectionChanged()
        {
            if (CollectionChanged != null)
                CollectionChanged(this, new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs("Count"));
        }

        /// <summary>
        /// The item goes before the given item in the shared list, or at its end when that item
        /// is not there.
        /// </summary>
        public void Add(SymbolInstanceViewModel item, SymbolInstanceViewModel before)
        {
            int index = _symbols.IndexOf(before);
            if (index == -1)
                _symbols.Add(item);
            else
                _symbols.Insert(index, item);
            OnCollectionChanged();
        }

        public void Add(SymbolInstanceViewModel item)
        {
            _symbols.Add(item);
            OnCollectionChanged();
        }

        /// <summary>
        /// The item goes before the index-th entry of this view, or at the end of the shared list
        /// past its last entry.
        /// </summary>
        public void Insert(SymbolInstanceViewModel item, int index)
        {
            int position = 0;
            for (int i = 0; i < _symbols.Count; i++)
            {
                if (!Accepts(_symbols[i]))
                    continue;
                if (position == index)
                {
                    _symbols.Insert(i, item);
                    OnCollectionChanged();
                    return;
                }
                position++;
            }
            _symbols.Add(item);
            OnCollectionChanged();
        }

        public void Clear()
        {
            bool changed = false;
            for (int i = _symbols.Count - 1; i >= 0; i--)
            {
                if (Accepts(_symbols[i]))
                {
                    _symbols.RemoveAt(i);
                    changed = true;
                }
            }
            if (changed)
                OnCollectionChanged();
        }

        public bool Contains(SymbolInstanceViewModel item)
        {
            return item != null && Accepts(item) && _symbols.Contains(item);
        }

        public void CopyTo(SymbolInstanceViewModel[] array, int arrayIndex)
        {
            foreach (SymbolInstanceViewModel item in this)
                array[arrayIndex++] = item;
        }

        public int Count
        {
            get
            {
                int count = 0;
                foreach (SymbolInstanceViewModel item in _symbols)
                {
                    if (Accepts(item))
                        count++;
                }
                return count;
            }
        }

        public bool IsReadOnly { get { return false; } }

        public bool Remove(SymbolInstanceViewModel item)
        {
            bool removed = _symbols.Remove(item);
            if (removed)
                OnCollectionChanged();
            return removed;
        }

        public IEnumerator<SymbolInstanceViewModel> GetEnumerator()
        {
            foreach (SymbolInstanceViewModel item in _symbols)
            {
                if (Accepts(item))
                    yield return item;
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }
    }

    /// <summary>The rule's symbols (everything but labels).</summary>
    public class SymbolCollection : SymbolInstanceFilterCollection
    {
        public SymbolCollection(ObservableCollection<SymbolInstanceViewModel> symbols) : base(symbols) { }

        protected override bool Accepts(SymbolInstanceViewModel item) { return !item.IsLabel; }
    }

    /// <summary>The rule's labels, text and symbol labels alike.</summary>
    public class LabelCollection : SymbolInstanceFilterCollection
    {
        public LabelCollection(ObservableCollection<SymbolInstanceViewModel> symbols) : base(symbols) { }

        protected override bool Accepts(SymbolInstanceViewModel item) { return item.IsLabel; }
    }

    /// <summary>The rule's labels drawn as symbols rather than as text.</summary>
    public class SymbolLabelCollection : SymbolInstanceFilterCollection
    {
        public SymbolLabelCollection(ObservableCollection<SymbolInstanceViewModel> symbols) : base(symbols) { }

        protected override bool Accepts(SymbolInstanceViewModel item) { return item.IsSymbolLabel; }
    }
}
