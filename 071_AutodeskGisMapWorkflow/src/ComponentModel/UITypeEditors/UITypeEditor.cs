using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Reflection;
using System.Windows;
using System.Workflow.ComponentModel;

using Autodesk.Gis.Map.Workflow.Services;

namespace Autodesk.Gis.Map.Workflow.ComponentModel.UITypeEditors
{
    /// <summary>
    /// Base class for the activity property type editors
    /// </summary>
    public abstract class UITypeEditor
    {
        /// <summary>
        /// Subclasses fill editor in CreateControl. Until then, Editor is null and Visibility
        /// throws.
        /// </summary>
        protected PropertyInfo propInfo;
        protected object propValue;
        protected Activity targetActivity;
        protected bool bindable;
        protected System.Windows.Controls.UserControl editor;
        private PropertyValueChangeHandler _propertyValueChangedEvent;

        #region Constructor
        public UITypeEditor()
        {
            this.bindable = false;
        }
        /// <summary>
        /// Read the property value of the target activity and create the editor control
        /// </summary>
        /// <param name="targetActivity"></param>
        /// <param name="propertyInfo"></param>
        public virtual void Initialize(Activity targetActivity, PropertyInfo propertyInfo)
        {
            // The order matters: the target and property are stored and the value is read before
            // CreateControl, which relies on them.
            this.targetActivity = targetActivity;
            this.propInfo = propertyInfo;
            this.PropertyValue = ReflectionUtils.GetPropertyValue(targetActivity, propertyInfo);
            this.CreateControl(this.propInfo, this.propValue);
            // Only editors that implement IUITypeEditorControl forward their changes. Any other
            // editor raises no change events.
            if (null != editor
                && typeof(IUITypeEditorControl).IsAssignableFrom(editor.GetType()))
            {
                // Subscribe to change event
                (editor as IUITypeEditorControl).OnPropertyValueChanged += this.FireOnPropertyValueChanged;
            }
        }
        #endregion Constructor

        #region public properties
        public System.Windows.FrameworkElement Editor
        {
            get
            {
                return this.editor;
            }
        }

        public Visibility Visibility
        {
            get
            {
                // This property passes straight through to the editor control, so it requires
                // Initialize to have run.
                return this.editor.Visibility;
            }
            set
            {
                this.editor.Visibility = value;
            }
        }
        
        public virtual bool Bindable
        {
            get
            {
                return this.bindable;
            }
            set
            {
                this.bindable = value;
            }
        }

        public virtual object PropertyValue
        {
            get
            {
                return this.propValue;
            }
            set
            {
                this.propValue = value;
            }
        }
        
        public event PropertyValueChangeHandler OnPropertyValueChanged
        {
            add
            {
                _propertyValueChangedEvent += value;
            }
            remove
            {
                _propertyValueChangedEvent -= value;
            }
        }

        public PropertyInfo PropertyInfo
        {
            get
            {
                return this.propInfo;
            }
        }
        #endregion public properties

        /// <summary>
        /// Create the editor control
        /// </summary>
        /// <param name="propInfo"></param>
        /// <param name="value"></param>
        protected abstract void CreateControl(PropertyInfo propInfo, object value);

        /// <summary>
        /// Fire the property value changed event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected void FireOnPropertyValueChanged(object sender, PropertyEventArgs e)
        {
            // The original sender is passed on, so subscribers see the editor control rather than
            // this object.
            if (this._propertyValueChangedEvent != null)
            {
                this._propertyValueChangedEvent(sender, e);
            }
        }

        /// <summary>
        /// Returns the element that determines the scope of the keyboard shortcut for hotkeys defined in the Accelerators section of the popup designer window.
        /// </summary>
        public abstract UIElement KeyboardShortcutTarget { get; }
    }
}
