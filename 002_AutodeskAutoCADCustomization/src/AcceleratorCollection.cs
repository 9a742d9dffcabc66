using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a collection of Accelerators.
    /// </summary>
    public class AcceleratorCollection : MenuGroupItemsCollection
    {
        /// <summary>
        /// The parameterless constructor leaves Owner null, so OnInsertComplete skips macro
        /// references and key-change events.
        /// </summary>
        internal AcceleratorCollection() : base(null) {}
        internal AcceleratorCollection(MenuGroup owner) : base(owner) {}

        #region overrides

        /// <summary>
        /// [override]
        /// </summary>
        protected override void OnValidate(object value)
        {
            base.OnValidate(value);
            
            if( !(value is MenuAccelerator) )
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
        }

        /// <summary>
        /// [override] called when a client calls Clear() on the list
        /// </summary>
        protected override void OnClear()
        {
            // for each item, remove refs, preserve "Contains()"
            foreach( Object o in List )
            {
                RemoveReferences(o);
            }
            base.OnClear();
        }

        /// <summary>
        /// [override]
        /// </summary>
        protected override void OnRemoveComplete(int idx, Object o)
        {
            // only call OnModified if this is a user action.
            if (! CustomizationSection.IsParsing)
                OnModified();

            // have to preserve the "Contains()" functionality,
            // so we can't remove the object until it has been
            // removed from the list.
            RemoveReferences(o);
        }

        /// <summary>
        /// [override] called during OnRemoveComplete()
        /// </summary>
        /// <param name="o">the object being removed</param>
        protected override void RemoveReferences(Object o)
        {
            // The base reference cleanup is skipped while parsing; the macro reference below is
            // removed in every case.
            if (! CustomizationSection.IsParsing)
                base.RemoveReferences(o);

            IReference refObj = o as IReference;
            CustomizationElement ce = o as CustomizationElement;

            // Only items that are both a CustomizationElement and an IReference hold a macro
            // reference to drop.
            if( refObj != null && ce != null )
            {
                ce.GetCUI().RemoveMacroRef(refObj.MacroID, ce);
            }
        }

        /// <summary>
        /// [override]
        /// </summary>
        protected override void OnInsertComplete(int idx, Object o)
        {
            // if we are reading in the menu, jump out.
            if (! CustomizationSection.IsParsing )
            {
                base.OnInsertComplete(idx, o);

                if( Owner != null )
                {
                    IReference refObj = o as IReference;
                    CustomizationElement ce = o as CustomizationElement;

                    // A null MacroID means the item points at no macro, so there is no reference
                    // to record.
                    if( refObj != null && ce != null && refObj.MacroID != null )
                    {
                        ce.GetCUI().AddMacroRef(refObj.MacroID, ce);
                        // whether this succeeds or not, we are done.
                    }

                    // Listeners on the owner are told the key set changed so clashes can be
                    // checked again.
                    IShortcutKeyCombo sk = o as IShortcutKeyCombo;
                    if( sk != null )
                    {
                        Owner.FireShortcutKeyChanged( sk, 
                                                        ShortcutKeyChangeAction.KeyChanged );
                    }
                }
            }
        }
        #endregion

        #region Public methods and properties

        /// <summary>
        /// Add an menuAccelerator to the collection, the Parent will be set
                /// </summary>
        public void Add(MenuAccelerator menuAccelerator)
        {
            List.Add( menuAccelerator );
        }

        /// <summary>
        /// Remove the MenuAccelerator at the specified position from the collection
        /// </summary>
        /// <param name="index">zero-based index of the accelerator to be removed</param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the specified Accelerator from the collection
        /// </summary>
        /// <param name="element">the accelerator to be removed</param>
        public void Remove(MenuAccelerator element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }

        public new MenuAccelerator this[int index]
        {
            get { return (MenuAccelerator)List[index]; }
            set { List[index] = value; }
        }

        public void Insert(int index, MenuAccelerator value)
        {
            List.Insert(index, value);
        }

        /// <summary>
        /// Get the index for a particular MenuAccelerator
        /// </summary>
        /// <param name="value">source MenuAccelerator</param>
        /// <returns></returns>
        public int IndexOf(MenuAccelerator value)
        {
            return List.IndexOf(value);
        }

        /// <summary>
        /// Test to see if a MenuAccelerator is contained in the 
        /// MenuAccelerator Collection
        /// </summary>
        /// <param name="value">source MenuAccelerator</param>
        /// <returns></returns>
        public bool Contains(MenuAccelerator value)
        {
            return List.Contains(value);
        }

        public void CopyTo(MenuAccelerator[] array, int index)
        {
            List.CopyTo(array, index);
        }

        /// <summary>
        /// The clone action is ignored; accelerators are copied without a name check.
        /// </summary>
        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            MenuAccelerator sourceMenuAccelerator = source as MenuAccelerator;
            MenuAccelerator insertMacro = insertBefore as MenuAccelerator;

            if (sourceMenuAccelerator == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            
           // An insertBefore of another type becomes null and index stays -1.
           return  Clone(sourceMenuAccelerator, insertMacro);
        }

        public MenuAccelerator Clone(MenuAccelerator sourceMenuAccelerator, MenuAccelerator insertBefore)
        {
            int index = -1;
            
            if (insertBefore != null)
                index = IndexOf(insertBefore);

            // The new accelerator is built from the source; placing it in a collection is left to
            // its constructor.
            MenuAccelerator cloned = new MenuAccelerator(sourceMenuAccelerator, Owner, index);
            return cloned;
        }

        /// <summary>
        /// [override]
        /// </summary>
        internal override void PostProcessCollection(MenuGroup owner)
        {
            // The base pass runs before the individual accelerators.
            base.PostProcessCollection(owner);

            // post process MenuAccelerator in the collection
            foreach (MenuAccelerator menuAccelerator in List)
            {
                menuAccelerator.PostProcess(owner);
            }
        }
        #endregion
    }
}
