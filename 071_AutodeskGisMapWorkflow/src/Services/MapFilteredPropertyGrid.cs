/*
 * A Windows Forms property grid that shows a filtered view of one selected object, with some
 * editors replaced. The selected object is wrapped in MapFilteredPropertyGridObjectWrapper, whose
 * GetProperties returns only the descriptor list built by RefreshProperties; grid and wrapper
 * share that list by reference. RefreshProperties gives workflow dependency properties
 * MapForcedEditorPropertyDescriptor entries carrying either MapPropertyBindTypeEditor or the
 * property's own editor. It then removes hidden attributes and names and re-adds browsable names.
 * MapPropertyBindTypeEditor opens a modal binding dialog for dependency properties without a
 * dedicated editor, and otherwise hands editing to the declared editor.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using Autodesk.Gis.Map.Workflow.ComponentModel;
using WF = System.Workflow.ComponentModel;

namespace Autodesk.Gis.Map.Workflow.Services
{
    public class MapFilteredPropertyGrid : PropertyGrid
    {
        #region Members
        private AttributeCollection hiddenAttributes = null;
        private string[] hiddenProperties;
        private string[] browsableProperties;
        private MapFilteredPropertyGridObjectWrapper wrapper;
        #endregion

        #region Properties
        /// <summary>
        /// Properties carrying these attributes are removed from the list. Like BrowsableProperties
        /// and HiddenProperties, a new value takes effect only the next time RefreshProperties
        /// runs, which happens when a different object is selected.
        /// </summary>
        [Browsable(false)]
        public AttributeCollection HiddenAttributes
        {
            get { return hiddenAttributes; }
            set
            {
                if (value != this.hiddenAttributes)
                {
                    this.hiddenAttributes = value;
                }
            }
        }

        /// <summary>
        /// Names are re-added as plain descriptors after the hidden filters run. A name that is
        /// both hidden and browsable therefore ends up shown, without the forced editor it might
        /// otherwise have had.
        /// </summary>
        public string[] BrowsableProperties
        {
            get { return this.browsableProperties; }
            set
            {
                if (value != this.browsableProperties)
                {
                    this.browsableProperties = value;
                }
            }
        }

        /// <summary>
        /// Setting a different array stores it and clears BrowsableProperties.
        /// </summary>
        public string[] HiddenProperties
        {
            get { return this.hiddenProperties; }
            set
            {
                if (value != this.hiddenProperties)
                {
                    this.hiddenProperties = value;
                    // Assignment order matters: set HiddenProperties before BrowsableProperties,
                    // or the browsable list is lost.
                    this.browsableProperties = null;
                }
            }
        }
        #endregion

        /// <summary>
        /// The descriptor list the wrapper exposes. It is handed to each wrapper by reference, so
        /// Clear and Add in RefreshProperties change what the current wrapper reports.
        /// </summary>
        List<PropertyDescriptor> propertyDescriptors = new List<PropertyDescriptor>();

        #region Constructors
        public MapFilteredPropertyGrid()
        {
            // wrapper is still null here, so the grid starts with no object.
            base.SelectedObject = wrapper;

            // Default hidden names, removed on every refresh when the object has such properties.
            this.hiddenProperties = new string[] { "Name", "BaseActivityType", "DynamicUpdateCondition", "Description" };
        }

        #endregion

        #region Methods


        /// <summary>
        /// Hides the base property. The getter unwraps the grid's current object, and the setter
        /// wraps value before handing it to the base grid.
        /// </summary>
        public new object SelectedObject
        {
            get
            {
                return (null == this.wrapper) ? null : ((MapFilteredPropertyGridObjectWrapper)base.SelectedObject).InternalObject;
            }
            set
            {
                // A null value drops the wrapper and empties the shared list, after which the
                // getter returns null.
                if (null == value)
                {
                    this.wrapper = null;
                    this.RefreshProperties();
                }
                else
                {
                    if (null == this.wrapper)
                    {
                        // After the first assignment InternalObject already equals value, so the
                        // next check skips RefreshProperties; the descriptor list is built here.
                        this.wrapper = new MapFilteredPropertyGridObjectWrapper(value);
                        this.RefreshProperties();
                    }

                    // Selecting the same instance again keeps the wrapper and the list; only a
                    // different instance, compared by reference, triggers a rebuild.
                    if (this.wrapper.InternalObject != value)
                    {
                        this.wrapper = new MapFilteredPropertyGridObjectWrapper(value);
                        this.RefreshProperties();
                    }

                    // Always update the wrapper's propertyDescriptors.
                    this.wrapper.PropertyDescriptors = this.propertyDescriptors;
                    // Reassigning the base object makes the grid query the wrapper's properties
                    // again.
                    base.SelectedObject = this.wrapper;
                }
            }
        }

        /// <summary>
        /// Only the first object is used, so the grid never shows a multi-selection, and an empty
        /// array changes nothing.
        /// </summary>
        public new object[] SelectedObjects
        {
            get { return new object[] { SelectedObject }; }
            set
            {
                if (value.Length > 0)
                {
                    SelectedObject = value[0];
                }
            }
        }

        /// <summary>
        /// Rebuilds the shared list in three passes: classify every property of the object, remove
        /// the hidden ones, then re-add the browsable ones.
        /// </summary>
        private void RefreshProperties()
        {
            this.propertyDescriptors.Clear();

            if (null == wrapper || null == wrapper.InternalObject)
            {
                return;
            }

            UITypeEditor bindEditor = new MapPropertyBindTypeEditor();
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(wrapper.InternalObject);

            foreach (PropertyDescriptor pd in properties)
            {
                // Each property starts out with the bind editor and keeps it unless a check below
                // turns it off or picks another editor.
                bool forceEditor = true;
                UITypeEditor editor = bindEditor;

                // Judge if is MapActivity's [DependencyProperty].
                WF.DependencyProperty dp = WF.DependencyProperty.FromName(pd.Name, this.wrapper.InternalObject.GetType());

                // Not [DependencyProperty], reset.
                if (null == dp)
                {
                    forceEditor = false;
                }
                else
                {
                    // Attributes are scanned in order, and the first decisive one wins. An
                    // EditorAttribute naming BindUITypeEditor is skipped, any other
                    // EditorAttribute supplies the editor, and the category
                    // MapSequence.GetCategory gives for "OutputParameters" marks the property
                    // plain. A property with both a custom editor and that category gets the
                    // editor if its EditorAttribute comes first.
                    foreach (Attribute at in pd.Attributes)
                    {
                        if (at is System.ComponentModel.EditorAttribute)
                        {
                            System.ComponentModel.EditorAttribute ea = at as System.ComponentModel.EditorAttribute;

                            Type editorType = Type.GetType(ea.EditorTypeName);
                            if (editorType == typeof(WF.Design.BindUITypeEditor))
                            {
                                continue;
                            }
                            // A new editor instance is created per property on each refresh, while
                            // one bind editor is shared by all properties of a refresh.
                            editor = Activator.CreateInstance(editorType) as UITypeEditor;
                            break;
                        }
                        else if (at is System.ComponentModel.CategoryAttribute)
                        {
                            System.ComponentModel.CategoryAttribute ca = at as System.ComponentModel.CategoryAttribute;
                            if (ca.Category == MapSequence.GetCategory("OutputParameters", ca))
                            {
                                forceEditor = false;
                                break;
                            }
                        }
                    }
                }

                if (forceEditor)
                {
                    // Wraps the descriptor so the grid uses the chosen editor in place of the one
                    // declared on the property.
                    this.propertyDescriptors.Add(new MapForcedEditorPropertyDescriptor(pd, editor));
                }
                else
                {
                    this.propertyDescriptors.Add(pd);
                }
            }

            if (null != this.hiddenAttributes)
            {
                foreach (Attribute current in this.hiddenAttributes)
                {
                    this.HideAttribute(current);
                }
            }

            // Names are looked up in the object's full property set, so a missing name yields
            // null, which HideProperty ignores. Any exception in either loop is swallowed, and
            // that name is skipped.
            var allPds = TypeDescriptor.GetProperties(wrapper.InternalObject);
            if (null != this.hiddenProperties)
            {
                foreach (string current in this.hiddenProperties)
                {
                    try
                    {
                        var pd = allPds[current];
                        this.HideProperty(pd);
                    }
                    catch (Exception)
                    {
                    }
                }
            }

            // Runs after hiding, so it can restore a hidden name. ShowProperty adds the plain
            // descriptor and skips one that is already listed.
            if (null != this.browsableProperties)
            {
                foreach (string current in this.browsableProperties)
                {
                    try
                    {
                        var pd = allPds[current];
                        if (null != pd)
                        {
                            this.ShowProperty(pd);
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }

        /// <summary>
        /// Removes every listed property that carries the given attribute, as TypeDescriptor
        /// matches it.
        /// </summary>
        private void HideAttribute(Attribute attribute)
        {
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(wrapper.InternalObject, new Attribute[] { attribute });
            if (null != properties && properties.Count != 0) // make sure to put this test Count!=0 to avoid fucking errors when using the runtime addon manager.
            {
                foreach (PropertyDescriptor current in properties)
                {
                    // Only enable same wrapped properties.
                    if (this.propertyDescriptors.Contains(current))
                    {
                        this.propertyDescriptors.Remove(current);
                    }
                }
            }
        }

        private void ShowAttribute(Attribute attribute)
        {
            PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(wrapper.InternalObject, new Attribute[] { attribute });
            if (null != properties && properties.Count != 0) // make sure to put this test Count!=0 to avoid fucking errors when using the runtime addon manager.
            {
                foreach (PropertyDescriptor current in properties)
                {
                    this.ShowProperty(current);
                }
            }
        }

        /// <summary>
        /// Adds only when no equal descriptor is present, so this path adds no duplicates.
        /// </summary>
        private void ShowProperty(PropertyDescriptor property)
        {
            if (!this.propertyDescriptors.Contains(property))
            {
                this.propertyDescriptors.Add(property);
            }
        }

        /// <summary>
        /// Lookup is by equality. MapForcedEditorPropertyDescriptor forwards Equals to the
        /// descriptor it wraps, so a wrapped list entry compares equal to the plain descriptor
        /// TypeDescriptor returns and can be removed by it.
        /// </summary>
        private void HideProperty(PropertyDescriptor property)
        {
            if (this.propertyDescriptors.Contains(property))
            {
                this.propertyDescriptors.Remove(property);
            }
        }
        #endregion
    }

    /// <summary>
    /// Editor for dependency properties of the wrapped object. It defers to a property's own
    /// editor, leaves output-parameter properties untouched, and otherwise opens a binding dialog.
    /// </summary>
    internal sealed class MapPropertyBindTypeEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            // Modal, shown by the grid as an ellipsis button, whenever there is an instance;
            // otherwise the base style.
            return (null != context && null != context.Instance ? UITypeEditorEditStyle.Modal : base.GetEditStyle(context));
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            if (null == context || null == context.Instance)
            {
                context.OnComponentChanged();
                return base.EditValue(context, provider, value);
            }

            // Behavior property can be edited by Binding component without judge the propertey type, simple returns.
            var wrapper = context.Instance as MapFilteredPropertyGridObjectWrapper;
            if (null == wrapper || null == wrapper.InternalObject)
            {
                context.OnComponentChanged();
                return base.EditValue(context, provider, value);
            }

            // Judge if is MapActivity's [DependencyProperty].
            WF.DependencyProperty dp = WF.DependencyProperty.FromName(context.PropertyDescriptor.Name, wrapper.InternalObject.GetType());
            // For a dependency property the attributes are scanned as in RefreshProperties. A
            // BindUITypeEditor is skipped, another declared editor takes over, and the
            // output-parameters category returns the value unchanged.
            if (null != dp)
            {
                var atts = context.PropertyDescriptor.Attributes;
                foreach (Attribute at in atts)
                {
                    if (at is System.ComponentModel.EditorAttribute)
                    {
                        System.ComponentModel.EditorAttribute ea = at as System.ComponentModel.EditorAttribute;

                        string typeName = ea.EditorTypeName;
                        Type type = Type.GetType(typeName);
                        UITypeEditor editor = (UITypeEditor)Activator.CreateInstance(type);

                        // It cannot equall to null, otherwise it cannot edit the Banding propertly.
                        if (null == editor || type == typeof(WF.Design.BindUITypeEditor))
                        {
                            continue;
                        }

                        // The component-changed notice is raised before the delegated editor runs.
                        context.OnComponentChanged();
                        return editor.EditValue(context, provider, value);
                    }
                    else if (at is System.ComponentModel.CategoryAttribute)
                    {
                        System.ComponentModel.CategoryAttribute ca = at as System.ComponentModel.CategoryAttribute;
                        if (ca.Category == MapSequence.GetCategory("OutputParameters", ca))
                        {
                            return value;
                        }
                    }
                }

                // The dialog is built for the first selected component, cast to Activity, and the
                // property's type. With nothing selected, the method falls through to the base
                // editor.
                System.ComponentModel.Design.ISelectionService selectionService = provider.GetService(typeof(System.ComponentModel.Design.ISelectionService)) as System.ComponentModel.Design.ISelectionService;
                ICollection collection = selectionService.GetSelectedComponents();
                object[] selectedObjects = new System.Collections.ArrayList(collection).ToArray();

                // Only bind component value supported, otherwise the EditorValue will not be changed and return.
                object oldvalue = value;

                // Get activity.
                if (collection.Count > 0)
                {
                    Workflow.ComponentModel.MapActivityPropertyGridBindUI bindEditor = new Workflow.ComponentModel.MapActivityPropertyGridBindUI((selectedObjects[0] as System.Workflow.ComponentModel.Activity), context.PropertyDescriptor.PropertyType);
                    bool? dialogResult = bindEditor.ShowDialog();
                    if (dialogResult.HasValue && dialogResult.HasValue && dialogResult.Value)
                    {
                        // Only an accepted dialog replaces the value, and an accepted dialog whose
                        // PropertyValue is null still keeps the old value.
                        oldvalue = bindEditor.PropertyValue;
                    }
                    return (null != oldvalue ? oldvalue : value);
                }
            }
            else
            {
                // Other properties use the first declared editor, including BindUITypeEditor, with
                // nothing skipped.
                var atts = context.PropertyDescriptor.Attributes;
                foreach (Attribute at in atts)
                {
                    if (at is System.ComponentModel.EditorAttribute)
                    {
                        System.ComponentModel.EditorAttribute ea = at as System.ComponentModel.EditorAttribute;
                        string typeName = ea.EditorTypeName;
                        Type type = Type.GetType(typeName);
                        UITypeEditor editor = (UITypeEditor)Activator.CreateInstance(type);
                        if (null != editor)
                        {
                            context.OnComponentChanged();
                            return editor.EditValue(context, provider, value);
                        }
                    }
                }
            }

            context.OnComponentChanged();
            return base.EditValue(context, provider, value);
        }
    }

    /// <summary>
    /// Presents the wrapped object to a property grid with a substituted property list. Apart from
    /// GetProperties and GetEditor, every member answers from the wrapped object with that object's
    /// own custom type descriptor bypassed.
    /// </summary>
    internal sealed class MapFilteredPropertyGridObjectWrapper : ICustomTypeDescriptor
    {
        private object internalObject = null;

        private List<PropertyDescriptor> propertyDescriptors =
                                    new List<PropertyDescriptor>();

        internal MapFilteredPropertyGridObjectWrapper(object obj)
        {
            this.internalObject = obj;
        }

        public object InternalObject
        {
            get { return this.internalObject; }
            set { this.internalObject = value; }
        }

        /// <summary>
        /// Write-only; the grid assigns its shared list here by reference.
        /// </summary>
        public List<PropertyDescriptor> PropertyDescriptors
        {
            set { this.propertyDescriptors = value; }
        }

        /// <summary>
        /// Ignores the attribute filter, so the grid gets the whole list whatever it asks for.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            return this.GetProperties();
        }

        public PropertyDescriptorCollection GetProperties()
        {
            PropertyDescriptor[] descriptors = propertyDescriptors.ToArray();
            // Copies the list into a read-only collection, so later list changes show only on the
            // next call.
            return new PropertyDescriptorCollection(descriptors, true);
        }

        /// <summary>
        /// Gets and sets made through the descriptors act on the wrapped object, not on the
        /// wrapper.
        /// </summary>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            return internalObject;
        }

        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this.internalObject, true);
        }

        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(this.internalObject, true);
        }

        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this.internalObject, true);
        }

        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this.internalObject, true);
        }

        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this.internalObject, true);
        }

        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this.internalObject, true);
        }

        public object GetEditor(Type editorBaseType)
        {
            // Asks about the wrapper itself rather than the wrapped object.
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this.internalObject, attributes, true);
        }

        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this.internalObject, true);
        }
    }

    /// <summary>
    /// Descriptor that passes every member to the wrapped descriptor except GetEditor, which
    /// returns the fixed editor for any requested editor base type.
    /// </summary>
    internal sealed class MapForcedEditorPropertyDescriptor : PropertyDescriptor
    {
        private PropertyDescriptor wrapped;

        private object editor;

        public MapForcedEditorPropertyDescriptor(PropertyDescriptor wrapped, object editor)
            : base(wrapped)
        {
            this.wrapped = wrapped;
            this.editor = editor;
        }

        public override object GetEditor(Type editorBaseType)
        {
            return this.editor;
        }

        public override AttributeCollection Attributes
        {
            get { return this.wrapped.Attributes; }
        }

        public override string Category
        {
            get { return this.wrapped.Category; }
        }

        public override Type ComponentType
        {
            get { return this.wrapped.ComponentType; }
        }

        public override TypeConverter Converter
        {
            get { return this.wrapped.Converter; }
        }

        public override string Description
        {
            get { return this.wrapped.Description; }
        }

        public override bool IsReadOnly
        {
            get { return this.wrapped.IsReadOnly; }
        }

        public override Type PropertyType
        {
            get { return this.wrapped.PropertyType; }
        }

        public override bool CanResetValue(object component)
        {
            return this.wrapped.CanResetValue(component);
        }

        public override object GetValue(object component)
        {
            return this.wrapped.GetValue(component);
        }

        public override bool IsLocalizable
        {
            get { return this.wrapped.IsLocalizable; }
        }

        public override void ResetValue(object component)
        {
            this.wrapped.ResetValue(component);
        }

        public override void SetValue(object component, object value)
        {
            this.wrapped.SetValue(component, value);
        }

        public override bool ShouldSerializeValue(object component)
        {
            return this.wrapped.ShouldSerializeValue(component);
        }

        public override bool SupportsChangeEvents
        {
            get { return this.wrapped.SupportsChangeEvents; }
        }

        public override void AddValueChanged(object component, EventHandler handler)
        {
            this.wrapped.AddValueChanged(component, handler);
        }

        /// <summary>
        /// Equality and hash code follow the wrapped descriptor, which lets list lookups in
        /// MapFilteredPropertyGrid match a wrapped entry against the plain descriptor.
        /// </summary>
        public override bool Equals(object obj)
        {
            return this.wrapped.Equals(obj);
        }

        public override PropertyDescriptorCollection GetChildProperties(object instance, Attribute[] filter)
        {
            return this.wrapped.GetChildProperties(instance, filter);
        }

        public override int GetHashCode()
        {
            return this.wrapped.GetHashCode();
        }

        public override bool DesignTimeOnly
        {
            get { return this.wrapped.DesignTimeOnly; }
        }

        public override string DisplayName
        {
            get { return this.wrapped.DisplayName; }
        }

        public override bool IsBrowsable
        {
            get { return this.wrapped.IsBrowsable; }
        }

        public override string Name
        {
            get { return this.wrapped.Name; }
        }

        public override void RemoveValueChanged(object component, EventHandler handler)
        {
            this.wrapped.RemoveValueChanged(component, handler);
        }

        public override string ToString()
        {
            return this.wrapped.ToString();
        }
    }
}
