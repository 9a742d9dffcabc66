using System;

namespace Autodesk.AutoCAD.Customization
{
    // Summary:
    //     Defines a particular set of ButtonItem objects.
    public class ButtonItemCollection : CustomizationCollection
    {
        /// <summary>
        /// Hides the base Owner, typed as a ButtonGroup, and gives null for any other owner.
        /// </summary>
        protected ButtonGroup Owner
        {
            get
            {
                return base.Owner as ButtonGroup;
            }
        }
        internal ButtonItemCollection(CustomizationElement owner) : base(owner) { }
        /// <summary>
        /// Copies the buttons directly into the list. Their insert hooks still run, and any
        /// non-ButtonItem node throws.
        /// </summary>
        internal ButtonItemCollection(CustomizationElement owner, CustomizationCollection nodes) : base(owner)
        {
            foreach (ButtonItem button in nodes)
            {
                List.Add(button);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);
            if (!(value is ButtonItem))
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
        }

        // Summary:
        //     Adds a ButtonItem object to ButtonItemCollection.
        //
        // Parameters:
        //   buttonItem:
        //     Specify the ButtonItem object to add to ButtonItemCollection.
        public void Add(ButtonItem buttonItem)
        {
            if (CustomizationSection.IsParsing || !Contains(buttonItem))
            {
                List.Add(buttonItem);
            }
        }

        // Summary:
        //     Removes a ButtonItem object from the ButtonItemCollection.
        //
        // Parameters:
        //   index:
        //     Specify the index of the ButtonItem object to be removed.
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        // Summary:
        //     Remove(element : ButtonItem) : void
        public void Remove(ButtonItem element)
        {
            if (List.Contains(element))
                List.Remove(element);
        }

        // Summary:
        //     Gets or sets the ButtonItem object in the ButtonItemCollection definition
        //     at the specified index.
        //
        // Parameters:
        //   index:
        //     Specify the index of the ButtonItem object in the ButtonItemCollection definition.
        public ButtonItem this[int index]
        {
            get
            {
                return (ButtonItem)List[index];
            }
            set
            {
                List[index] = value;
            }
        }

        // Summary:
        //     Inserts a ButtonItem object into ButtonItemCollection at the specified index.
        //
        // Parameters:
        //   index:
        //     Specify the index of ButtonItemCollection at which the ButtonItem object
        //     is to be inserted.
        //
        //   value:
        //     Specify the ButtonItem object to be inserted.
        public void Insert(int index, ButtonItem value)
        {
            List.Insert(index, value);
        }

        // Summary:
        //     Returns the index of ButtonItem object to locate in ButtonItemCollection.
        //
        // Parameters:
        //   value:
        //     Specify the ButtonItem object to locate in ButtonItemCollection.
        //
        // Returns:
        //     An Int32 whose value is the index of the ButtonItem object if found in
        //     ButtonItemCollection. Otherwise, the return value is -1, which indicates
        //     failure.
        public int IndexOf(ButtonItem value)
        {
            return List.IndexOf(value);
        }

        // Summary:
        //     Determines whether ButtonItemCollection contains a specific ButtonItem object.
        //
        // Parameters:
        //   value:
        //     Specify the ButtonItem object to locate in ButtonItemCollection.
        //
        // Returns:
        //     True if the ButtonItem object is found in ButtonItemCollection. False if
        //     the ButtonItem object is not found in ButtonItemCollection.
        public bool Contains(ButtonItem value)
        {
            return List.Contains(value);
        }

        // Summary:
        //     Copies the entire ButtonItemCollection to a ButtonItem array starting at
        //     the specified index of the target array.
        //
        // Parameters:
        //   array:
        //     Specifies the ButtonItem to copy to.
        //
        //   index:
        //     Specifies the zero-based index in array at which copying begins.
        public void CopyTo(ButtonItem[] array, int index)
        {
            List.CopyTo(array, index);
        }

        /// <summary>
        /// If insertBefore is given but not in this collection, nothing is created and null comes
        /// back. The modified notice is raised only when an item was made.
        /// </summary>
        public ButtonItem Clone(ButtonItem sourceMenuItem, ButtonItem insertBefore)
        {
            int idx = -1;
            ButtonItem retBtnItem = null;
            if (insertBefore != null)
            {
                idx = IndexOf(insertBefore);
                if (idx != -1)
                {
                    retBtnItem = new ButtonItem(Owner, sourceMenuItem, idx);
                }
            }
            else
            {
                retBtnItem = new ButtonItem(Owner, sourceMenuItem, -1);
            }
            if (retBtnItem != null)
            {
                OnModified();
            }
            return retBtnItem;
        }
    }
}
