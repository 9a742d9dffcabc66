using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Represents a collection of temporary overrides.
    /// </summary>
    public class TemporaryOverrideCollection : MenuGroupItemsCollection
    {  
        // constructors
        internal TemporaryOverrideCollection() : base(null) {}
        /// <summary>
        /// The parameterless constructor leaves Owner null, but Clone reads
        /// Owner.CustomizationSection, so it needs an owner.
        /// </summary>
        internal TemporaryOverrideCollection(MenuGroup owner) : base(owner) {}

        #region Public methods and properties
        /// <summary>
        /// Add a TemporaryOverride to the collection, the Parent will be set
        /// </summary>
        public void Add(TemporaryOverride temporaryOverride)
        {
            List.Add( temporaryOverride );
        }

        /// <summary>
        /// Remove the TemporaryOverride at the specified position from the collection
        /// </summary>
        /// <param name="index"></param>
        public void Remove(int index)
        {
            // range is checked as well
            if ( index > -1 && index < List.Count )
            {
                TemporaryOverride tempOver = (TemporaryOverride)this[index];

                // Both referenced macros are taken out of their own macro lists before the
                // override goes, so each override's up and down macros must be set.
                tempOver.DownOverride.MenuMacroReference.Parent.MenuMacros.Remove( tempOver.DownOverride.MenuMacroReference );
                tempOver.UpOverride.MenuMacroReference.Parent.MenuMacros.Remove( tempOver.UpOverride.MenuMacroReference );

                // if we are deleting a shift based key, also delete the shift equivalent to it.
                bool isShiftKey = tempOver.Key.isShiftKey();
                
                List.RemoveAt(index);

                if (isShiftKey)
                {
                    // Removes only the first other override whose key is a shift key, then stops;
                    // RemoveAt is safe here because of the break.
                    foreach (TemporaryOverride enumTempOver in List)
                    {
                        if (enumTempOver.Key.isShiftKey())
                        {
                            List.RemoveAt(IndexOf(enumTempOver));
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Remove the specified TemporaryOverride from the collection
        /// </summary>
        /// <param name="element"></param>
        public void Remove(TemporaryOverride element)
        {
            // Goes through the index form so the macro cleanup and shift pairing above also apply.
            if (Contains(element))
            {
                Remove(IndexOf(element));
            }
        }

        public new TemporaryOverride this[int index]
        {
            get { return (TemporaryOverride)List[index]; }
            set { List[index] = value; }
        }

        public void Insert(int index, TemporaryOverride value)
        {
            List.Insert(index, value);
        }

        /// <summary>
        /// Get the index for a particular TemporaryOverride
        /// </summary>
        /// <param name="value">source TemporaryOverride</param>
        /// <returns></returns>
        public int IndexOf(TemporaryOverride value)
        {
            return List.IndexOf(value);
        }

        /// <summary>
        /// Test to see if a TemporaryOverride is contained in the 
        /// TemporaryOverride Collection
        /// </summary>
        /// <param name="value">source TemporaryOverride</param>
        /// <returns></returns>
        public bool Contains(TemporaryOverride value)
        {
            return List.Contains(value);
        }

        public void CopyTo(TemporaryOverride[] array, int index)
        {
            List.CopyTo(array, index);
        }

        /// <summary>
        /// The clone action is ignored; temporary overrides are copied without a name check.
        /// </summary>
        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            TemporaryOverride sourceTemporaryOverride = source as TemporaryOverride;
            TemporaryOverride insertTemporaryOverride = insertBefore as TemporaryOverride;

            if (sourceTemporaryOverride == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            return Clone(sourceTemporaryOverride, insertTemporaryOverride);
        }

        public TemporaryOverride Clone(TemporaryOverride sourceTemporaryOverride, TemporaryOverride insertBefore)
        {
            int index = -1;
            // An insertBefore not in the collection gives -1, as if none was given.
            if (insertBefore != null)
                index = IndexOf(insertBefore);

            MenuMacro mMacroDown = null;
            MenuMacro mMacroUp = null;

            // process up macro
            if( sourceTemporaryOverride != null && sourceTemporaryOverride.UpOverride != null )
            {
                bool cloneUpMacro = true;

                // use the existing one if possible.
                MenuMacro foundMacro = Owner.CustomizationSection.FindMenuMacro(sourceTemporaryOverride.UpOverride.MenuMacroReference.ElementID);
                // An existing Overrides macro is shared only when no override in this collection
                // already points at it; otherwise it is copied.
                if(foundMacro!=null && foundMacro.macro.type == MacroType.Overrides)
                {
                    // there is already such a macro
                    // If the new temporary override is not referenced anywhere then use this macro else clone it
                    cloneUpMacro = false;
                    // Every override in the list must have both DownOverride and UpOverride set,
                    // or this check throws.
                    foreach( TemporaryOverride tempOver in List )
                    {
                        if( tempOver.DownOverride.MenuMacroReference.ElementID == foundMacro.ElementID ||
                            tempOver.UpOverride.MenuMacroReference.ElementID == foundMacro.ElementID )
                        {
                            // found a reference to the macro
                            cloneUpMacro = true;
                        }

                        // One reference is enough to require a copy, so the scan ends there.
                        if(cloneUpMacro) // stop the loop if we know we already have to clone the macro
                            break;
                    }
                }
                // if we have to clone the macro
                if(cloneUpMacro)
                    mMacroUp = Owner.CustomizationSection.CloneMenuMacro( sourceTemporaryOverride.UpOverride.MenuMacroReference,false);
                else
                {
                    mMacroUp = sourceTemporaryOverride.UpOverride.MenuMacroReference;
                }
            }

            // process down macro
            if( sourceTemporaryOverride != null && sourceTemporaryOverride.DownOverride != null )
            {
                bool cloneDownMacro = true;

                // use the existing one if possible.
                MenuMacro foundMacro = Owner.CustomizationSection.FindMenuMacro(sourceTemporaryOverride.DownOverride.MenuMacroReference.ElementID);
                // Same rule as the up macro: share an unused Overrides macro, copy one already in
                // use.
                if(foundMacro!=null && foundMacro.macro.type == MacroType.Overrides)
                {
                    // there is already such a macro
                    // If the new temporary override is not referenced anywhere then use this macro else clone it
                    cloneDownMacro = false;
                    foreach( TemporaryOverride tempOver in List )
                    {
                        if( tempOver.DownOverride.MenuMacroReference.ElementID == foundMacro.ElementID ||
                            tempOver.UpOverride.MenuMacroReference.ElementID == foundMacro.ElementID )
                        {
                            // found a reference to the macro
                            cloneDownMacro = true;
                        }

                        if(cloneDownMacro) // stop the loop if we know we already have to clone the macro
                            break;
                    }
                }
                // if we have to clone the macro
                if(cloneDownMacro)
                {
                    mMacroDown = Owner.CustomizationSection.CloneMenuMacro(sourceTemporaryOverride.DownOverride.MenuMacroReference,false);
               
                }
                else
                {
                    mMacroDown = sourceTemporaryOverride.DownOverride.MenuMacroReference;
                }
            }

            // A missing up or down override in the source passes null for that macro.
            TemporaryOverride cloned = new TemporaryOverride(Owner, sourceTemporaryOverride, mMacroDown, mMacroUp, index);
            return cloned;
        }

        /// <summary>
        /// Determines if a string is the same as one of the temp overrides' name.
        /// </summary>
        /// <param name="name">string to test</param>
        /// <returns></returns>
        public bool IsNameFree(string name)
        {
            if (List != null)
            {
                foreach (TemporaryOverride t in List)
                {
                    if (t.Name != null && Util.IsEqualNoCase(t.Name, name))
                        return false;
                }
            }

            return true;
        }

        /// <summary>
        /// [override]
        /// </summary>
        internal override void PostProcessCollection(MenuGroup owner)
        {
            base.PostProcessCollection(owner);

            // post process TemporaryOverrides in the collection
            foreach (TemporaryOverride temporaryOverride in List)
            {
                temporaryOverride.PostProcess(owner);
            }
        }
        
        /// <summary>
        /// Returns the temporary override with the name specified in argument 
        /// </summary>
        public TemporaryOverride FindTemporaryOverrideWithName(string toName)
        {
            if(toName==null)
                return null;

            foreach(TemporaryOverride t in List)
            {
                if(t.Name!=null && Util.IsEqualNoCase(t.Name,toName))
                    return t;
            }

            return null;
        }
        #endregion
    }
}
