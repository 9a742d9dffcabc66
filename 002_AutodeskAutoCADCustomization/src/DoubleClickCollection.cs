using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// collection of DoubleClick actions
    /// </summary>
    public class DoubleClickCollection : MenuGroupItemsCollection
    {
        // constructors
        internal DoubleClickCollection() : base(null) {}
        /// <summary>
        /// The parameterless constructor leaves the owner null.
        /// </summary>
        internal DoubleClickCollection(MenuGroup owner) : base(owner) {}


        #region Public methods and properties
        /// <summary>
        /// Add an dblclk to the collection, the Parent will not be set
        /// </summary>
        public void Add(DoubleClickAction doubleclickAction)
        {
            // Duplicates are accepted only while parsing, matching the other Add methods.
            if (CustomizationSection.IsParsing || !Contains(doubleclickAction))
                List.Add( doubleclickAction );
        }

        /// <summary>
        /// Remove the DoubleClickAction at the specified position from the collection
        /// </summary>
        /// <param name="index">zero-based index of the action to be removed</param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the specified DoubleClickAction from the collection
        /// </summary>
        /// <param name="element">the action to be removed</param>
        public void Remove(DoubleClickAction element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }


        public new DoubleClickAction this[int index]
        {
            get { return (DoubleClickAction)List[index]; }
            set { List[index] = value; }
        }


        public void Insert(int index, DoubleClickAction value)
        {
            List.Insert(index, value);
        }

        /// <summary>
        /// Get the index for a particular DoubleClickAction
        /// </summary>
        /// <param name="value">source DoubleClickAction</param>
        /// <returns></returns>
        public int IndexOf(DoubleClickAction value)
        {
            return List.IndexOf(value);
        }

        /// <summary>
        /// Test to see if a DoubleClickAction is contained in the 
        /// DoubleClickAction Collection
        /// </summary>
        /// <param name="value">source DoubleClickAction</param>
        /// <returns></returns>
        public bool Contains(DoubleClickAction value)
        {
            return List.Contains(value);
        }

        public void CopyTo(DoubleClickAction[] array, int index)
        {
            List.CopyTo(array, index);
        }

        /// <summary>
        /// The clone action is ignored; double-click actions are copied without a name check.
        /// </summary>
        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            DoubleClickAction sourceDoubleClickAction = source as DoubleClickAction;
            DoubleClickAction insertDoubleClickAction = insertBefore as DoubleClickAction;

            if (sourceDoubleClickAction == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            
            // An insertBefore of another type becomes null and index stays -1.
            return Clone(sourceDoubleClickAction, insertDoubleClickAction);
        }

        public DoubleClickAction Clone(DoubleClickAction sourceDoubleClickAction, DoubleClickAction insertBefore)
        {
            int index = -1;
            if (insertBefore != null)
                index = IndexOf(insertBefore);

            DoubleClickAction cloned = new DoubleClickAction(Owner, sourceDoubleClickAction, index);
            return cloned;
        }

        /// <summary>
        /// [override]
        /// </summary>
        internal override void PostProcessCollection(MenuGroup owner)
        {
            // The base pass runs before the individual actions.
            base.PostProcessCollection(owner);

            foreach (DoubleClickAction doubleClickAction in List)
            {
                doubleClickAction.PostProcess(owner);
            }
        }
        #endregion
    }
}
