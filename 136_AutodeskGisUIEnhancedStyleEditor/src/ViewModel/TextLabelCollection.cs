/*
 * Exposes only the text-label entries of a shared observable list of symbol-instance view models
 * as an ICollection. It holds no items of its own: Count, Contains, CopyTo and enumeration filter
 * the shared list by IsTextLabel on every call, while adds and inserts write straight into that
 * list. Changes made through its own methods raise a Reset CollectionChanged so that bound views
 * re-read the filtered contents.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Collections.Specialized;

namespace Autodesk.Gis.UI.EnhancedStyleEditor.ViewModel
{
    public class TextLabelCollection: ICollection<SymbolInstanceViewModel>, INotifyPropertyChanged, INotifyCollectionChanged
    {
        #region Constructor

        /// <summary>
        /// Wraps the caller's list rather than copying it, so changes made elsewhere show up here.
        /// A null argument gets a private empty list.
        /// </summary>
        public TextLabelCollection(ObservableCollection<SymbolInstanceViewModel> symbols)
        {
            if (symbols != null)
                _symbols = symbols;
            else
                _symbols = new ObservableCollection<SymbolInstanceViewModel>();
        }

        #endregion

        #region Operands
        
        /// <summary>
        /// Reset tells listeners to re-read the whole view, since positions in the shared list do
        /// not match positions in this filtered one.
        /// </summary>
        internal void OnCollectionChanged()
        {
            if (CollectionChanged != null)
                CollectionChanged(this, new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }

        /// <summary>
        /// Inserts item just before after in the shared list, or appends it when after is not
        /// found.
        /// </summary>
        public void Add(SymbolInstanceViewModel item, SymbolInstanceViewModel after)
        {
            int index = _symbols.IndexOf(after);
            if( index == -1)
                _symbols.Add(item);
            else
                _symbols.Insert(index, item);

            OnCollectionChanged();
        }

        /// <summary>
        /// Appends without raising this view's CollectionChanged; only the shared list's own event
        /// fires.
        /// </summary>
        public void Add(SymbolInstanceViewModel item)
        {
            _symbols.Add(item);
        }

        public void Clear()
        {
            bool bChange = false;
            // Removes only text labels. It walks backwards so that removals do not shift entries
            // still to be visited, and raises one Reset if anything was removed.
            for (int i = _symbols.Count - 1; i >= 0; i--)
            {
                if (_symbols[i].IsTextLabel)
                {
                    bChange = true;
                    _symbols.RemoveAt(i);
                }
            }
            if(bChange)
                OnCollectionChanged();
        }

        public bool Contains(SymbolInstanceViewModel item)
        {
            // An item that is in the shared list but is not a text label counts as absent.
            return item.IsTextLabel && _symbols.Contains(item);
        }

        /// <summary>
        /// Copies only text labels, in shared-list order, starting at arrayIndex.
        /// </summary>
        public void CopyTo(SymbolInstanceViewModel[] array, int arrayIndex)
        {
            foreach (SymbolInstanceViewModel item in this)
            {
                array[arrayIndex++] = item;
            }
        }

        public int Count
        {
            get
            {
                int count = 0;

                // Counted by a full scan of the shared list on every read.
                for (int i = _symbols.Count - 1; i >= 0; i--)
                {
                    if (_symbols[i].IsTextLabel)
                        count++;
                }
                
                return count;
            }
        }

        /// <summary>
        /// index counts entries whose IsLabel is false, and item goes in just before the entry
        /// reached at that count, ahead of any labels in between. Example: for [S0, L0, S1], index
        /// 1 puts item at position 1, before L0. A negative index is treated as 0, and if the loop
        /// ends without a match, item is appended.
        /// </summary>
        public void Insert(SymbolInstanceViewModel item, int index)
        {
            if (index < 0)
                index = 0;

            int newIndex = 0;
            for (int i = 0; i < _symbols.Count; i++)
            {
                if (newIndex == index)
                {
                    _symbols.Insert(i, item);
                    OnCollectionChanged();
                    return;
                }
                else
                {
                    if (_symbols[i].IsLabel)
                        continue;

                    newIndex++;
                }
            }

            _symbols.Add(item);
            OnCollectionChanged();
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

        /// <summary>
        /// Removes item from the shared list whatever its kind, and raises Reset only when
        /// something was actually removed.
        /// </summary>
        public bool Remove(SymbolInstanceViewModel item)
        {
            bool bRemove = _symbols.Remove(item);
            if (bRemove)
            {
                NotifyCollectionChangedEventArgs notify = new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset);
                if (CollectionChanged != null)
                    CollectionChanged(this, notify);
            }

            return bRemove;
        }

        /// <summary>
        /// Walks the shared list's enumerator and skips entries whose IsTextLabel is false, so
        /// Current is a text label whenever MoveNext has returned true.
        /// </summary>
        private class LabelEnumerator : IEnumerator<SymbolInstanceViewModel>
        {
            public LabelEnumerator(IEnumerator<SymbolInstanceViewModel> labels)
            {
                this._labels = labels;

                this.Reset();
            }

            public SymbolInstanceViewModel Current
            {
                get
                {
                    return _labels.Current;
                }
            }

            object System.Collections.IEnumerator.Current
            {
                get
                {
                    return this.Current;
                }
            }

            public bool MoveNext()
            {
                bool more = _labels.MoveNext();
                // Keeps advancing past entries that are not text labels until one is found or the
                // list ends.
                while (more && !_labels.Current.IsTextLabel)
                {
                    more = _labels.MoveNext();
                }

                return more;
            }

            public void Reset()
            {
                _labels.Reset();
            }

            public void Dispose()
            {
            }

            private IEnumerator<SymbolInstanceViewModel> _labels;
        }

        /// <summary>
        /// Changing the shared list while this enumerator is in use makes the underlying enumerator
        /// throw, as for any ObservableCollection.
        /// </summary>
        public IEnumerator<SymbolInstanceViewModel> GetEnumerator()
        {
            return new LabelEnumerator(_symbols.GetEnumerator());
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return GetEnumerator() as System.Collections.IEnumerator;
        }

        public event NotifyCollectionChangedEventHandler CollectionChanged;

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion
        
        #region Private Field

        private ObservableCollection<SymbolInstanceViewModel> _symbols;

        #endregion
    }
}
