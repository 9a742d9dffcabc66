/*
 * A ribbon item holding a most-recently-used list of workflow files and the one that is current,
 * kept in step with the static WorkflowCmdStorage. Initialize loads the stored MRU list and
 * Uninitialize writes it back. In between, the storage's CurrentWorkflowChanged event adds or
 * selects items, while a selection through Current moves the item to the front and reports it to
 * the storage. Items holds the entries front first, capped by ItemsLimit, and one placeholder item
 * stands for a newly created workflow that has no file yet.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.IO;
using System.Windows.Data;
using System.Windows.Markup;
using AcMapRibbonWrapper;
using Autodesk.Windows;

namespace Autodesk.Map.Ribbon
{
    public class WorkflowCombo : RibbonItem
    {
        #region Members
        object mCurrent = null;
        BindingBase mCurrentBinding = null;
        BindingBase mItemsBinding = null;
        double mfSelectedItemWidth = WorkflowComboBox.DefaultSelectedItemWidth;
        double mfDropDownHeight = WorkflowComboBox.DefaultDropDownHeight;
        double mfDropDownWidth = WorkflowComboBox.DefaultDropDownWidth;
        int mItemsLimit = WorkflowCmdStorage.MaxOfMRU;
        ObservableCollection<object> mItems = new ObservableCollection<object>();

        /// <summary>
        /// Placeholder reused for each newly created workflow. Only its Text is set here, so it has
        /// no FileName and is never reported to the storage. It is dropped when a real file is
        /// added or selected.
        /// </summary>
        WorkflowComboItem newItem = new WorkflowComboItem();
        #endregion

        #region Constructor
        public WorkflowCombo()
            : base()
        {
            ResizeStyle = RibbonItemResizeStyles.Full;

            // The handler is attached on construction; Initialize removes it and adds it again so
            // it stays attached only once.
            WorkflowCmdStorage.CurrentWorkflowChanged += WorkflowCmdStorage_CurrentWorkflowChanged;
        }

        void WorkflowCmdStorage_CurrentWorkflowChanged(object sender, AcMapRibbonWrapper.WorkflowChangedEventArgs args)
        {
            // External is the type this combo itself passes to UpdateCurrent in OnCurrentChanged, so
            // it is not handled again here.
            if (args.ChangedType == WorkflowChangedType.External)
                return;

            // The storage flag stays raised for the whole handler and is lowered at its end.
            WorkflowCmdStorage.SuppressedCurrentWorkflowChanged = true;
            if (args.ChangedType == WorkflowChangedType.IntermediateSaved)
                AddItem(args.NewValue);
            else if (args.ChangedType == WorkflowChangedType.Created)
            {
                newItem.Text = args.NewValue;

                // Contains is checked against the same placeholder instance, so it is inserted
                // only once however often workflows are created.
                if (!Items.Contains(newItem))
                    Items.Insert(0, newItem);

                // Setting Current to the placeholder skips OnCurrentChanged's storage update,
                // since the placeholder has no file.
                Current = newItem;
            }
            else if (args.ChangedType == WorkflowChangedType.Open || args.ChangedType == WorkflowChangedType.Saved)
            {
                // AddItem returns null when the file does not exist, and the current selection
                // then stays unchanged.
                WorkflowComboItem item = AddItem(args.NewValue);

                if (item!=null)
                    Current = item;
            }
      		WorkflowCmdStorage.SuppressedCurrentWorkflowChanged = false;
        }

        #endregion

        #region Properties
        public double SelectedItemWidth
        {
            get
            {
                return mfSelectedItemWidth;
            }
            set
            {
                if (mfSelectedItemWidth != value)
                {
                    mfSelectedItemWidth = value;
                    NotifyPropertyChanged("SelectedItemWidth");
                }
            }
        }

        public double DropDownWidth
        {
            get
            {
                return mfDropDownWidth;
            }
            set
            {
                if (mfDropDownWidth != value)
                {
                    mfDropDownWidth = value;
                    NotifyPropertyChanged("DropDownWidth");
                }
            }
        }

        public double DropDownHeight
        {
            get
            {
                return mfDropDownHeight;
            }
            set
            {
                if (mfDropDownHeight != value)
                {
                    mfDropDownHeight = value;
                    NotifyPropertyChanged("DropDownHeight");
                }
            }
        }

        public int ItemsLimit
        {
            get
            {
                return mItemsLimit;
            }
            set
            {
                if (mItemsLimit != value)
                {
                    mItemsLimit = value;
                    NotifyPropertyChanged("ItemsLimit");
                }
            }
        }

        public ObservableCollection<object> Items
        {
            get
            {
                return mItems;
            }
            private set
            {
                if (Object.ReferenceEquals(mItems, value) == true)
                    return;

                mItems = value;
                NotifyPropertyChanged("Items");
            }
        }

        public BindingBase ItemsBinding
        {
            get
            {
                return mItemsBinding;
            }
            set
            {
                if (Object.ReferenceEquals(mItemsBinding, value) == true)
                    return;

                // A non-null binding empties the local item list; setting null leaves the list as
                // it is.
                if (value != null && Items.Count > 0)
                    Items.Clear();
                
                mItemsBinding = value;
                NotifyPropertyChanged("ItemsBinding");
            }
        }

        [DefaultValue(null), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object Current
        {
            get
            {
                return mCurrent;
            }
            set
            {
                if (Object.ReferenceEquals(mCurrent, value) == true)
                    return;
                                
                // OnCurrentChanged runs before mCurrent is updated, so during that call the
                // property still returns the previous item.
                OnCurrentChanged(value);
                mCurrent = value;
                NotifyPropertyChanged("Current");
            }
        }

        // This is not the Source Data for the Combo Box. Use this binding to automically update
        // your Data Model based upon the selection and the current selected item.
        public BindingBase CurrentBinding
        {
            get
            {
                return mCurrentBinding;
            }
            set
            {
                if (Object.ReferenceEquals(mCurrentBinding, value) == true)
                    return;

                mCurrentBinding = value;
                NotifyPropertyChanged("CurrentBinding");
            }
        }
        #endregion

        #region RibbonItem Overrides
        public override void CopyFrom(RibbonItem source)
        {
            base.CopyFrom(source);

            WorkflowCombo sourceItem = source as WorkflowCombo;
            if (sourceItem != null)
            {
                DropDownWidth = sourceItem.DropDownWidth;
                DropDownHeight = sourceItem.DropDownHeight;
                SelectedItemWidth = sourceItem.SelectedItemWidth;

                // Items are copied one by one into this combo's own collection rather than sharing
                // the source's collection.
                Items.Clear();
                foreach (object item in sourceItem.Items)
                    Items.Add(item);

                // Current is set after the items are copied, because OnCurrentChanged moves the
                // item within Items and reports it to the storage.
                Current = sourceItem.Current;
                // When the source's ItemsBinding is non-null and differs from this one, that
                // setter empties the items copied above.
                ItemsBinding = sourceItem.ItemsBinding;
                CurrentBinding = sourceItem.CurrentBinding;
            }
        }

        /// <summary>
        /// This method is called by the RibbonComboBox class while initializing itself.
        /// </summary>
        public void Initialize()
        {
            WorkflowCmdStorage.CurrentWorkflowChanged -= WorkflowCmdStorage_CurrentWorkflowChanged;
            WorkflowCmdStorage.CurrentWorkflowChanged += WorkflowCmdStorage_CurrentWorkflowChanged;
            ArrayList items = WorkflowCmdStorage.MRUList;
            // The stored list is walked from the end because AddItem inserts at the front. A
            // stored list of A, B, C adds C, then B, then A, and ends in the same order A, B, C.
            for (int i = items.Count - 1; i >= 0; --i)
            {
                string itemText = items[i] as string;
                // Entries that are not strings or are empty are skipped, and AddItem also skips
                // files that no longer exist.
                if (!String.IsNullOrEmpty(itemText))
                    AddItem(itemText);
            }

            if (Items.Count > 0)
                Current = Items[0];            
        }

        /// <summary>
        /// The Uninitialize method is called by the RibbonComboBox class while disposing off itself.
        /// </summary>
        public void Uninitialize()
        {
            WorkflowCmdStorage.CurrentWorkflowChanged -= WorkflowCmdStorage_CurrentWorkflowChanged;
            FlushToRegistry();
        }
        #endregion

        #region Private Methodss

        /// <summary>
        /// Manages the On Current Item Chnaged Method
        /// </summary>
        /// <param name="newValue">The new value of the selected Item</param>
        protected void OnCurrentChanged(object newValue)
        {
            if (newValue == null)
                return;
            // The placeholder is neither moved nor reported, since it has no file name.
            if (newValue == newItem)
                return;

            RemoveNewItem();
            
            // newValue must already be in Items, because its index is passed to Move; it must also
            // be a WorkflowComboItem for the cast below.
            Items.Move(Items.IndexOf(newValue), 0);
            
            string fileName = (newValue as WorkflowComboItem).FileName;
            WorkflowCmdStorage.UpdateCurrent(fileName, WorkflowChangedType.External);
        }

        /// <summary>
        /// Writes the file names in list order, front first; the placeholder and any entry that is
        /// not a WorkflowComboItem are left out.
        /// </summary>
        private void FlushToRegistry()
        {
            ArrayList mru = new ArrayList();

            WorkflowComboItem item;
            foreach (object comboItem in Items)
            {
                item = comboItem as WorkflowComboItem;
                if (item != null && !String.IsNullOrEmpty(item.FileName))
                    mru.Add(item.FileName);
            }

            WorkflowCmdStorage.MRUList = mru;
        }

        private void RemoveNewItem()
        {
            Items.Remove(newItem);
        }
       
        public WorkflowComboItem AddItem(string fileName)
        {
            // Returns null without touching Items when the file does not exist.
            FileInfo data = new FileInfo(fileName);
            if (!data.Exists)
                return null;

            RemoveNewItem();

            // MRu "LRU" Algorithm.
            WorkflowComboItem item = null;
            bool found = false;
            foreach (Object obj in Items)
            {
                WorkflowComboItem comboBoxItem = obj as WorkflowComboItem;
                // File names are matched ignoring case, against the full path stored when the item
                // was created.
                if (String.Compare(comboBoxItem.FileName, fileName, true) == 0)
                {
                    found = true;
                    item = comboBoxItem;
                    break;
                }
            }

            if (found)
            {
                int index = Items.IndexOf(item);
                if (index != 0) // move it front
                    Items.Move(index, 0);
            }
            else
            {
                item = new WorkflowComboItem();
                // Text is the file name without its extension, so a path ending in Survey.xml
                // gives Survey; FileName and Description both hold the full path.
                item.Text = data.Name.Substring(0, data.Name.Length - data.Extension.Length);
                item.FileName = data.FullName;
                item.Description = data.FullName;
                Items.Insert(0, item);
            }

            // remove last if count is more than allowed mru items 
            if (Items.Count > mItemsLimit)
                Items.RemoveAt(Items.Count - 1);

            return item;
        }
        #endregion
    }
}
