/*
 * Shared designer types. Two event-argument classes carry a property and a value, and the derived
 * one lets a handler turn down the change with a reason. Three class-level attributes tag activity
 * classes with an image file or resource, a visible/abstract flag and a toolbox category type. The
 * attributes only store these values.
 */
using System;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows;
using System.Reflection;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// PropertyInfo can be replaced after construction, but Value is fixed by the constructor and
    /// cannot be changed.
    /// </summary>
    public class PropertyEventArgs : EventArgs
    {
        #region Fields
        PropertyInfo propertyInfo;
        object propValue;
        #endregion

        #region Properties
        public PropertyInfo PropertyInfo
        {
            get { return this.propertyInfo; }
            set { this.propertyInfo = value; }
        }

        public object Value
        {
            get { return this.propValue; }
        }
        #endregion //Properties

        #region Constructor
        public PropertyEventArgs(PropertyInfo propertyInfo, object propertyValue) : base()
        {
            this.propertyInfo = propertyInfo;
            this.propValue = propertyValue;
        }


        #endregion Constructor
    }

    /// <summary>
    /// A handler sets Cancel to true to reject the proposed value and may fill in Reason. A change
    /// is allowed unless some handler cancels it.
    /// </summary>
    public class PreviewPropertyValueChangeEventArgs : PropertyEventArgs
    {
        #region Fields
        bool cancel = false;
        /// <summary>
        /// Empty rather than null, so a handler that cancels without giving a reason still leaves
        /// readable text.
        /// </summary>
        string reason = string.Empty;

        #endregion //Fields

        #region Properties
        public bool Cancel
        {
            get { return cancel; }
            set { cancel = value; }
        }

        public string Reason
        {
            get { return reason; }
            set { reason = value; }
        }
        #endregion //Properties

        #region Constructor
        public PreviewPropertyValueChangeEventArgs(PropertyInfo propertyInfo, object propertyValue)
            : base(propertyInfo, propertyValue)
        {
            // default to allow this change
            this.cancel = false;            
        }

        #endregion //Constructor
    }
    /// <summary>
    /// User to specify designer image file name or resource
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class ActivityDesignerImageAttribute : Attribute
    {
        #region Fields

        /// <summary>
        /// Both stay null until set through the named properties in the attribute usage. Nothing
        /// here stops both from being given at once.
        /// </summary>
        string imageFile;
        string imageResource;

        #endregion Fields

        #region Properties
        public string ImageFile
        {
            get { return this.imageFile; }
            set { this.imageFile = value; }
        }
        public string ImageResource
        {
            get { return this.imageResource; }
            set { this.imageResource = value; }
        }
        #endregion Properties
    }

    /// <summary>
    /// Attibute to identify activites to expose as designers
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class VisibleActivityAttribute : Attribute
    {
        /// <summary>
        /// VisibleActivityAttribute has no parameterless constructor, so every use must pass this
        /// flag, as in [VisibleActivity(false)].
        /// </summary>
        private bool isAbstract;

        public bool IsAbstract
        {
            get { return this.isAbstract; }
            set { this.isAbstract = value; }
        }

        public VisibleActivityAttribute(bool isAbstract)
        {
            this.isAbstract = isAbstract;
        }
    }

    /// <summary>
    /// Attribute for toolbox category
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class ToolboxCategoryAttribute : Attribute
    {
        /// <summary>
        /// Holds a Type rather than a name, so the category is named by a type reference such as
        /// typeof(SomeCategory). Null is accepted.
        /// </summary>
        private Type category;

        public Type Category
        {
            get { return category; }
            set { category = value; }
        }

        /// <summary>
        /// Constructor for ToolboxCategoryAttribute
        /// </summary>
        /// <param name="cat">The category type</param>
        public ToolboxCategoryAttribute(Type cat)
        {
            this.category = cat;                
        }
    }
}
