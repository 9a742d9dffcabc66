/*
 * Extends the tooltip grid so that its toolbar shows only its first two buttons, with localized
 * captions, and so that categories are listed by GlobalizedCategoryAttribute.Order instead of by
 * name. Each Refresh runs the base refresh and then ReorderCategories. That method reaches private
 * PropertyGrid members by reflection. It climbs from the default grid entry to the entry holding
 * the category rows, sorts those rows with CategoryItemComparer, writes them back with Clear and
 * AddRange, and then invokes GetAllGridEntries on the grid view. The selection and value handlers
 * switch SurveyProperty.ReturnNullValue and refresh. The static
 * PropertySorterConverter.IsSortAllowed flag is set on construction, on sort-mode change and on
 * handle destruction.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Gis.Map.Survey.Resources;
using Autodesk.Gis.Map.Survey.UI.Utils;

namespace Autodesk.Gis.Map.Survey.UI.Controls
{
    /// <summary>
    /// This is a custom PropertyGrid that displays our custom buttons and also orders
    /// the categories by their category attributes.
    /// </summary>    
    public class CustomPropertyGrid : PropertyGridCustomTooltip
    {
        /// <summary>
        /// Pairs a category row with the attribute found for it, which may be null, so that rows
        /// can be sorted by attribute while the original row objects are written back.
        /// </summary>
        class CategoryItem
        {
            private GlobalizedCategoryAttribute globalizedAttribute;
            private object item;

            public CategoryItem(GlobalizedCategoryAttribute globalizedAttribute, object item)
            {
                this.globalizedAttribute = globalizedAttribute;
                this.item = item;
            }

            public object Item 
            {
                get { return item; }
            }

            public GlobalizedCategoryAttribute GlobalizedAttribute
            {
                get { return globalizedAttribute; }
            }
        }

        class CategoryItemComparer : IComparer<CategoryItem>
        {
            /// <summary>
            /// A row with no attribute gets order int.MaxValue, so it sorts after every row whose
            /// attribute has a smaller Order. Equal orders with attributes on both sides fall back
            /// to a case-insensitive compare of Category: orders 1 and 1 with categories "b" and
            /// "A" put "A" first. Two rows without attributes compare as equal.
            /// </summary>
            public int Compare(CategoryItem item1, CategoryItem item2)
            {
                int order1 = item1.GlobalizedAttribute != null ? item1.GlobalizedAttribute.Order : int.MaxValue;
                int order2 = item2.GlobalizedAttribute != null ? item2.GlobalizedAttribute.Order : int.MaxValue;
                if (order1 == order2 && item1.GlobalizedAttribute != null && item2.GlobalizedAttribute != null)
                {
                    return new System.Collections.CaseInsensitiveComparer().Compare(item1.GlobalizedAttribute.Category, item2.GlobalizedAttribute.Category); 
                }

                return Comparer.DefaultInvariant.Compare(order1, order2);
            }
        }

        /// <summary>
        /// Sorting is allowed and the toolbar is trimmed as soon as the grid is built.
        /// </summary>
        public CustomPropertyGrid()
            :base()
        {
            UseCompatibleTextRendering = false; // Workaround a bug LockBits throws 
                                                // errors when using Collegiate with
                                                // EnableVisualStyles();

            Autodesk.Gis.Map.Survey.UI.Utils.PropertySorterConverter.IsSortAllowed = true;
            // The same trimming runs again in OnSystemColorsChanged.
            FixToolBar();
        }

        /// <summary>
        /// Returns the first direct child control that is a ToolStrip, or null when none exists.
        /// </summary>
        private ToolStrip ToolStrip
        {
            get
            {
                ToolStrip foundControl = null;
                foreach (var c in this.Controls)
                {
                    foundControl = c as ToolStrip;
                    if (foundControl != null)
                    {
                        return foundControl;
                    }
                }
                return foundControl;
            }
        }

        /// <summary>
        /// count goes up for every toolbar item, buttons and separators alike. So only buttons at
        /// positions 0 and 1 stay visible. Every separator is hidden, and items of any other kind
        /// are left as they are but still counted.
        /// </summary>
        private void FixToolBar()
        {
            ToolStrip ts = ToolStrip;
            if (ts == null)
            {
                return;
            }

            int count = 0;
            foreach (var c in ts.Items)
            {
                ToolStripButton button = c as ToolStripButton;
                if (button != null)
                {
                    button.Visible = count < 2;
                    if (count < 2)
                    {
                        // The key is built from the position: the button at position 1 reads
                        // PropertyGridTxt1.
                        button.Text = LocalizedStrings.GetString("PropertyGridTxt" + count);
                    }
                }
                else
                {
                    var sep = c as ToolStripSeparator;
                    if (sep != null)
                    { 
                        sep.Visible = false;
                    }
                }

                ++count;
            }             
        }

        protected override void OnSystemColorsChanged(EventArgs e)
        {
            base.OnSystemColorsChanged(e);
            FixToolBar();
        }

        /// <summary>
        /// Only the selected SurveyProperty has ReturnNullValue set to true. The previous selection
        /// is reset to false before the new one is set, and the refresh that follows also reorders
        /// the categories.
        /// </summary>
        protected override void OnSelectedGridItemChanged(SelectedGridItemChangedEventArgs e)
        {
            base.OnSelectedGridItemChanged(e);
            SurveyProperty surveyProperty = e.OldSelection == null ? null : e.OldSelection.Value as SurveyProperty;

            if (surveyProperty != null)
            {
                surveyProperty.ReturnNullValue = false;
            }

            surveyProperty = e.NewSelection == null ? null : e.NewSelection.Value as SurveyProperty;

            if (surveyProperty != null)
            {
                surveyProperty.ReturnNullValue = true;
            }

            this.SuspendLayout();
            this.Refresh();
            this.ResumeLayout();
        }

        protected override void OnPropertyValueChanged(PropertyValueChangedEventArgs e)
        {
            base.OnPropertyValueChanged(e);
            // After an edit, the changed SurveyProperty goes back to ReturnNullValue false and the
            // grid is refreshed. Values of any other type cause no refresh here.
            SurveyProperty surveyProperty = e.ChangedItem == null ? null : e.ChangedItem.Value as SurveyProperty;

            if (surveyProperty != null)
            {
                surveyProperty.ReturnNullValue = false;
                this.Refresh();
            }
        }

        protected override void OnHandleDestroyed(EventArgs e)
        {
            // Destroying the handle sets IsSortAllowed back to true, clearing any false left by
            // alphabetical mode.
            Autodesk.Gis.Map.Survey.UI.Utils.PropertySorterConverter.IsSortAllowed = true;
            base.OnHandleDestroyed(e);
        }

        protected override void OnPropertySortChanged(EventArgs e)
        {
            // IsSortAllowed is false only while the grid is in alphabetical mode. It is set before
            // the base call, so handlers raised by the base already see the new value.
            Autodesk.Gis.Map.Survey.UI.Utils.PropertySorterConverter.IsSortAllowed = PropertySort != PropertySort.Alphabetical;
            base.OnPropertySortChanged(e);
        }

        /// <summary>
        /// Reordering runs after base.Refresh so that the sort applies to the entries the base
        /// left. The finally keeps SuspendLayout and ResumeLayout paired even if a reflected call
        /// throws.
        /// </summary>
        public override void Refresh()
        {
            SuspendLayout();
            try
            {
                base.Refresh();
                ReorderCategories();
            }
            finally
            {
                ResumeLayout();
            }
        }

        /// <summary>
        /// Every member used here is looked up by name on private PropertyGrid internals. A missing
        /// one skips its step or ends the method, and the base order then stays.
        /// </summary>
        private void ReorderCategories()
        {
            Type type = typeof(PropertyGrid);

            MethodInfo methodInfo = type.GetMethod("GetPropEntries", BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
            if (methodInfo != null)
            {
                // GetPropEntries is invoked first, when it exists, before the grid view and the
                // default entry are read.
                methodInfo.Invoke(this, null);
            }

            object propertyView = null;
            methodInfo = type.GetMethod("GetPropertyGridView", BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
            if (methodInfo != null)
            {
                propertyView = methodInfo.Invoke(this, null);
            }

            if (propertyView == null)
            {
                return;
            }

            // This is PropertyGrid's own parameterless GetDefaultGridEntry, not the one-argument
            // helper below.
            methodInfo = type.GetMethod("GetDefaultGridEntry", BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
            bool foundCategory = false;
            if (methodInfo != null)
            {
                object item = methodInfo.Invoke(this, null);
                // The default entry itself is not tested. Only its ancestors are tested, up to the
                // first one whose type is Root or until there is no parent. GetGridItemType
                // reports Root when it cannot read the type, so the climb also stops there.
                // foundCategory records whether a Category entry was passed on the way up.
                while (item != null)
                {
                    item = GetParentGridEntry(item);
                    if (item == null)
                    {
                        break;
                    }

                    GridItemType gridType = GetGridItemType(item);
                    if (gridType == GridItemType.Root)
                    {
                        break;
                    }
                    else if (gridType == GridItemType.Category)
                    {
                        foundCategory = true;
                    }
                }

                // When Item != null we are at Category Level
                if (item != null && foundCategory)
                {
                    // The children of the entry where the climb stopped are the category rows.
                    // Each row is paired with its attribute and sorted. Array.Sort does not keep
                    // the relative order of rows that compare as equal.
                    ICollection collection = GetChildCollection(item);
                    if (collection != null && collection.Count > 0)
                    {
                        var sortedItem = new CategoryItem[collection.Count];
                        int i = 0;
                        GlobalizedCategoryAttribute globalizedAttribute;
                        CategoryItem category;
                        foreach (object gridItem in collection)
                        {
                            globalizedAttribute = this.GetGlobalizedAttribute(gridItem);
                            category = new CategoryItem(globalizedAttribute, gridItem);
                            sortedItem[i++] = category;
                        }
                        Array.Sort(sortedItem, new CategoryItemComparer());

                        // Update list
                        object[] destItems = CreateGridArray(collection.GetType(), sortedItem.Length);
                        // The array is typed to the collection's element type so that AddRange can
                        // take it. When that type is not found, nothing is written back and the
                        // grid view is not asked to rebuild.
                        if (destItems != null)
                        {
                            i = 0;
                            foreach (CategoryItem entry in sortedItem)
                            {
                                destItems[i++] = entry.Item;
                            }

                            // The collection is rewritten in sorted order, and only then is
                            // GetAllGridEntries(true) invoked on the grid view.
                            SetChildCollection(collection, destItems);
                            
                            MethodInfo refreshGridView = propertyView.GetType().GetMethod("GetAllGridEntries", BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new Type[] { typeof(bool) }, null);
                            if (refreshGridView != null)
                            {
                                refreshGridView.Invoke(propertyView, new object[] { true });
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The element type is the return type of destType's GetEntry(int). The result is null when
        /// destType is null or has no such method. The cast to object[] also gives null if that
        /// return type is a value type.
        /// </summary>
        private object[] CreateGridArray(Type destType, int size)
        {
            object[] array = null;

            // Test the destination and get the entry type
            if (destType != null)
            {
                // Get GetEntry by reflection
                MethodInfo itemTypeInfo = destType.GetMethod("GetEntry", BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance, null, new Type[] { typeof(int) }, null);
                if (itemTypeInfo != null)
                {
                    // Create array
                    array = Array.CreateInstance(itemTypeInfo.ReturnType, size) as object[];
                }
            }

            return array;
        }

        /// <summary>
        /// Rows that are not categories get null. For a category, the attribute is first read from
        /// the descriptor of the row's first child. If that yields none, the public properties of
        /// SelectedObject are scanned, and the first one whose attribute Category equals the row's
        /// PropertyLabel wins.
        /// </summary>
        private GlobalizedCategoryAttribute GetGlobalizedAttribute(object item)
        {
            GlobalizedCategoryAttribute globalizedAttribute = null;
            if (this.GetGridItemType(item) == GridItemType.Category)
            {
                // First we get it "safe" from here
                object defaultItem = this.GetDefaultGridEntry(item);
                PropertyDescriptor itemDescriptor;
                if (defaultItem != null)
                {
                    itemDescriptor = this.GetDescriptorItem(defaultItem);
                    if (itemDescriptor != null)
                    {
                        globalizedAttribute = itemDescriptor.Attributes[typeof(GlobalizedCategoryAttribute)] as GlobalizedCategoryAttribute;
                    }
                }

                object selectedObject = SelectedObject;
                if (globalizedAttribute == null && selectedObject != null)
                {
                    string propertyLabel = GetPropertyLabelItem(item);
                    if (!string.IsNullOrEmpty(propertyLabel))
                    {
                        System.Reflection.PropertyInfo[] infos = selectedObject.GetType().GetProperties();
                        object[] itemsAtts;
                        foreach (var info in infos)
                        {
                            itemsAtts = info.GetCustomAttributes(typeof(GlobalizedCategoryAttribute), false);
                            if (itemsAtts != null && itemsAtts.Length > 0)
                            {
                                globalizedAttribute = itemsAtts[0] as GlobalizedCategoryAttribute;
                                if (globalizedAttribute != null && globalizedAttribute.Category == propertyLabel)
                                {
                                    break;
                                }

                                // A property whose attribute names another category clears the
                                // result, so a non-matching attribute is never returned.
                                globalizedAttribute = null;
                            }
                        }
                    }
                }
            }
            return globalizedAttribute;
        }

        /// <summary>
        /// Reads the PropertyLabel getter by reflection. It returns null for a null item, a missing
        /// getter or a null value.
        /// </summary>
        private string GetPropertyLabelItem(object item)
        {
            string propertyLabel = null;
            if (item != null)
            {
                MethodInfo getPropertyLabel = item.GetType().GetMethod("get_PropertyLabel", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
                if (getPropertyLabel != null)
                {
                    object label = getPropertyLabel.Invoke(item, null);
                    propertyLabel = label != null ? label.ToString() : null;
                }
            }

            return propertyLabel;
        }

        /// <summary>
        /// Same pattern as GetPropertyLabelItem. A value that is not a PropertyDescriptor also
        /// gives null.
        /// </summary>
        private PropertyDescriptor GetDescriptorItem(object item)
        {
            PropertyDescriptor descriptor = null;
            if (item != null)
            {
                MethodInfo valueGetter = item.GetType().GetMethod("get_PropertyDescriptor", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
                if (valueGetter != null)
                {
                    descriptor = valueGetter.Invoke(item, null) as PropertyDescriptor;
                }
            }

            return descriptor;
        }

        // The caller must verify that gridItmes are of the correct type.
        private void SetChildCollection(object collection, object[] gridItems)
        {
            // Nothing happens unless a Clear method is found. AddRange gets the whole array as its
            // single argument.
            if (collection != null)
            {
                // Clear the items
                MethodInfo itemCleaner = collection.GetType().GetMethod("Clear", BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
                if (itemCleaner != null)
                {
                    itemCleaner.Invoke(collection, null);
                    MethodInfo adder = collection.GetType().GetMethod("AddRange", BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
                    if (adder != null)
                    {
                        adder.Invoke(collection, new object[] { gridItems });
                    }
                }
            }
        }

        /// <summary>
        /// Returns the ChildCollection value only when it is an ICollection, and null otherwise.
        /// </summary>
        private ICollection GetChildCollection(object item)
        {
            ICollection collection = null;
            if (item != null)
            {
                MethodInfo getChildCollection = item.GetType().GetMethod("get_ChildCollection", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
                if (getChildCollection != null)
                {
                    collection = getChildCollection.Invoke(item, null) as ICollection;
                }
            }
            return collection;
        }

        /// <summary>
        /// Returns element 0 of the item's child collection through its int indexer. It returns
        /// null for a null item, a missing or empty collection, or a missing indexer.
        /// </summary>
        private object GetDefaultGridEntry(object item)
        {
            object entry = null;
            if (item != null)
            {
                ICollection collection = GetChildCollection(item);
                if (collection != null && collection.Count > 0)
                {            
                    MethodInfo get_Item = collection.GetType().GetMethod("get_Item", BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.GetProperty, null, new Type[] { typeof(int) }, null);
                    if (get_Item != null)
                    {
                        entry = get_Item.Invoke(collection, new object[] { 0 });
                    }
                }
            }
            return entry;
        }

        private object GetParentGridEntry(object item)
        {
            object entry = null;
            if (item != null)
            {
                MethodInfo getParent = item.GetType().GetMethod("get_ParentGridEntry", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
                if (getParent != null)
                {
                    entry = getParent.Invoke(item, null);
                }
            }

            return entry;
        }

        /// <summary>
        /// Root is the fallback for a null item or a missing getter, which stops the climb in
        /// ReorderCategories.
        /// </summary>
        private GridItemType GetGridItemType(object item)
        {
            GridItemType gridItemType = GridItemType.Root;
            if (item != null)
            {
                MethodInfo getGridItem = item.GetType().GetMethod("get_GridItemType", BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public | BindingFlags.GetProperty);
                if (getGridItem != null)
                {
                    gridItemType = (GridItemType)getGridItem.Invoke(item, null);
                }
            }
            return gridItemType;
        }
    }
}
