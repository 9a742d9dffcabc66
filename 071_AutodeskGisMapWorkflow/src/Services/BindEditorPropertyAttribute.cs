/*
 * Attribute for properties that carries three flags: editability, browse support and use of the
 * drop-down bind editor. Each flag stays false unless a constructor or a setter changes it.
 */
using System;

namespace Autodesk.Gis.Map.Workflow.Services
{
    /// <summary>
    /// Only properties can be targets, and with AllowMultiple left at its default a property can
    /// carry the attribute just once.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class BindEditorPropertyAttribute : Attribute
    {
        private bool isEditable;
        private bool isBrowseSupported;
        private bool useDropDownBindEditor;

        /// <summary>
        /// Neither editable nor browsable, without the drop-down editor (the form 066's activities use).
        /// </summary>
        public BindEditorPropertyAttribute()
        {
        }

        public BindEditorPropertyAttribute(bool isEditable, bool isBrowseSupported)
        {
            this.isEditable = isEditable;
            this.isBrowseSupported = isBrowseSupported;
        }

        /// <summary>
        /// Chains to the two-argument constructor, so only the third flag is assigned here.
        /// </summary>
        public BindEditorPropertyAttribute(bool isEditable, bool isBrowseSupported, bool useDropDownBindEditor)
            : this(isEditable, isBrowseSupported)
        {
            this.useDropDownBindEditor = useDropDownBindEditor;
        }

        /// <summary>
        /// The public setters allow named arguments, e.g. [BindEditorProperty(IsEditable = true)]
        /// sets only that flag and leaves the other two false.
        /// </summary>
        public bool IsEditable
        {
            get { return isEditable; }
            set { isEditable = value; }
        }

        public bool IsBrowseSupported
        {
            get { return isBrowseSupported; }
            set { isBrowseSupported = value; }
        }

        public bool UseDropDownBindEditor
        {
            get { return useDropDownBindEditor; }
            set { useDropDownBindEditor = value; }
        }
    }
}
