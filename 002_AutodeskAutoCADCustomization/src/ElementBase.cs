/*
 * Base for elements of a customization tree: each element holds a weak link to its parent, set at
 * construction or later by PostProcess, and follows those links upward to reach the root section,
 * its CUI wrapper, and to pass change notices toward the root.
 */
namespace Autodesk.AutoCAD.Customization
{
    using System;
    using System.Xml.Serialization;

    public abstract class ElementBase
    {
        // We use a WeakReference to the parent.
        WeakReference _parent;

        protected ElementBase(ElementBase parent)
        {
            // A null parent is skipped because the Parent setter throws on null, so the element
            // stays parentless until PostProcess assigns one.
            if (parent != null)
            {
                Parent = parent;
            }
        }

        internal virtual void PostProcess(ElementBase parent)
        {
            Parent = parent;
        }

        [XmlIgnore]
        public ElementBase Parent
        {
            get { return (_parent == null) ? null : (_parent.Target as ElementBase); }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("PostProcessable.Parent cannot be set to null.");

                // After the first assignment the same WeakReference is retargeted instead of
                // allocating a new one.
                if (_parent == null)
                    _parent = new WeakReference(value);
                else
                    _parent.Target = value;
            }
        }

        internal CustWrap GetCUI()
        {
            if (this is CustomizationSection)
                return ((CustomizationSection)(this)).CUI;
            else
                return this.CustomizationSection.CUI;
        }

        public CustomizationSection CustomizationSection
        {
            get
            {
                if (this is CustomizationSection) return this as CustomizationSection;

                ElementBase parent = Parent;
                if (parent == null) return null;

                // Climbs to the topmost ancestor, and yields null if that root is not a
                // CustomizationSection.
                while (parent.Parent != null)
                {
                    parent = parent.Parent;
                }

                return parent as CustomizationSection;
            }
        }

        public virtual void SetIsModified()
        {
            // Propagation stops at the child of the section, so the section's own SetIsModified is
            // never called from here.
            if (Parent != null && !(Parent is CustomizationSection))
            {
                Parent.SetIsModified();
            }
        }
    }
}
