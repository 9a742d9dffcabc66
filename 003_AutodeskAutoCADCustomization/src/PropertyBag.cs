/*
 * Lets a property grid show and edit a changing set of properties. Elements add properties to a
 * PropertyBag, which keeps them in a PropertySpecCollection in the order they were added. Through
 * ICustomTypeDescriptor the grid gets one PropertySpecDescriptor per property, and its reads and
 * writes go to ReadValue and WriteValue, which raise the bag's events. PropertyBagWithObjects also
 * reads and writes, by reflection, the member each property names on its object, and marks the
 * element modified after a write. searchFor and replaceIn run find and replace over string values:
 * searchFor reports positions, and replaceIn takes the positions back to do the edit.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Reflection;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>The properties a bag shows, in the order they were added.</summary>
    public class PropertySpecCollection : CollectionBase
    {
        public PropertySpec this[int index]
        {
            get { return (PropertySpec)List[index]; }
        }

        public int Add(PropertySpec value) { return List.Add(value); }

        /// <summary>The index of the property bound to a member, or -1.</summary>
        public int IndexOfMemberName(string memberName)
        {
            // Looks only at specs that carry a member name, and the first match wins, so a
            // duplicate member name hides any later spec with the same name.
            for (int i = 0; i < Count; i++)
            {
                PropertySpecWithMemberName spec = List[i] as PropertySpecWithMemberName;
                if (spec != null && spec.MemberName == memberName)
                    return i;
            }
            return -1;
        }

        /// <summary>The property bound to a member (or named so), or null.</summary>
        public PropertySpec GetProperty(string memberName)
        {
            // Tries the member name first, then falls back to a spec's display Name, so the grid's
            // default property can be given either way.
            int index = IndexOfMemberName(memberName);
            if (index >= 0)
                return this[index];
            foreach (PropertySpec spec in List)
                if (spec.Name == memberName)
                    return spec;
            return null;
        }
    }

    /// <summary>
    /// The set of properties the property grid shows for the selected customization elements. The
    /// elements add their properties (IPropertyBag.AddProperty); the grid reads and writes them
    /// through this bag's type descriptor, which raises the Get/Set events around each access.
    /// </summary>
    public class PropertyBag : ICustomTypeDescriptor, IPropertyBag
    {
        /// <summary>
        /// Readonly, and Properties hands out this same instance, so callers that add to or clear
        /// Properties change what the grid shows.
        /// </summary>
        private readonly PropertySpecCollection properties = new PropertySpecCollection();

        public PropertyBag(CustomizationSection uidResolver)
        {
            UidResolver = uidResolver;
        }

        /// <summary>The customization file the properties' elements belong to.</summary>
        public CustomizationSection UidResolver { get; private set; }

        public PropertySpecCollection Properties { get { return properties; } }

        /// <summary>The property the grid selects first (by member name).</summary>
        public string DefaultProperty { get; set; }

        /// <summary>The tree node whose element the bag shows.</summary>
        public CUITreeNode TreeNode { get; private set; }

        public void SetCurrentTreeNode(CUITreeNode node) { TreeNode = node; }

        /// <summary>
        /// During a read only GetValue is raised. During a write BeforeSetValue, SetValue and
        /// AfterSetValue are raised in that order. The two Internal events are raised only by
        /// PropertyBagWithObjects, around its member access.
        /// </summary>
        public event PropertySpecEventHandler GetValue;
        public event PropertySpecEventHandler BeforeSetValue;
        public event PropertySpecEventHandler SetValue;
        public event PropertySpecEventHandler AfterSetValue;
        public event PropertySpecEventHandler AfterGetInternalValue;
        public event PropertySpecEventHandler AfterSetInternalValue;

        /// <summary>Whether one of the properties is bound to an element of the type.</summary>
        public bool BagContainsType(Type type)
        {
            // IsInstanceOfType counts subclasses, so asking for a base type is true when any
            // property's object derives from it. Specs with no object never match.
            foreach (PropertySpec spec in properties)
            {
                PropertySpecWithMemberNameAndObject withObject = spec as PropertySpecWithMemberNameAndObject;
                if (withObject != null && withObject.Obj != null && type.IsInstanceOfType(withObject.Obj))
                    return true;
            }
            return false;
        }

        protected virtual void OnGetValue(PropertySpecEventArgs e)
        {
            if (GetValue != null)
                GetValue(this, e);
        }

        /// <summary>Asks the BeforeSetValue handlers and the property's validator; then sets the value.</summary>
        protected virtual void OnSetValue(PropertySpecEventArgs e)
        {
            // A BeforeSetValue handler can veto the write by setting e.Invalid. The property's own
            // isValid check runs only when no handler has vetoed, and after a veto neither
            // SetValue nor AfterSetValue is raised.
            if (BeforeSetValue != null)
                BeforeSetValue(this, e);
            if (e.Invalid || !e.Property.isValid(e))
                return;
            if (SetValue != null)
                SetValue(this, e);
            if (AfterSetValue != null)
                AfterSetValue(this, e);
        }

        protected void RaiseAfterGetInternalValue(PropertySpecEventArgs e)
        {
            if (AfterGetInternalValue != null)
                AfterGetInternalValue(this, e);
        }

        protected void RaiseAfterSetInternalValue(PropertySpecEventArgs e)
        {
            if (AfterSetInternalValue != null)
                AfterSetInternalValue(this, e);
        }

        /// <summary>The current value of a property (through the GetValue handlers).</summary>
        internal object ReadValue(PropertySpec spec)
        {
            // The value starts as the spec's DefaultValue, so if no handler sets e.Value the grid
            // shows the default.
            PropertySpecEventArgs e = new PropertySpecEventArgs(spec, spec.DefaultValue, this);
            OnGetValue(e);
            return e.Value;
        }

        internal void WriteValue(PropertySpec spec, object value)
        {
            // The write returns nothing, so a write vetoed in OnSetValue goes unnoticed here.
            OnSetValue(new PropertySpecEventArgs(spec, value, this));
        }

        /// <summary>
        /// Finds a text in the properties' values: the hits as pairs of the property and the list
        /// of the text's positions in its value, or null when there is none.
        /// </summary>
        public ArrayList searchFor(string searchString, bool ignoreCase, bool editableOnly)
        {
            ArrayList hits = null;
            // The search text is lowercased once here when case is ignored, and that flag also
            // goes to each spec's own searchFor.
            string text = ignoreCase ? searchString.ToLower() : searchString;
            foreach (PropertySpec spec in properties)
            {
                // Skips specs without a member name and, when editableOnly is set, read-only
                // specs, so hits point only at values that replaceIn can write.
                if (!(spec is PropertySpecWithMemberName) || (editableOnly && spec.ReadOnly))
                    continue;
                ArrayList positions = spec.searchFor(text, ignoreCase);
                if (positions == null)
                    continue;
                if (hits == null)
                    hits = new ArrayList();
                // Hits are stored flat as pairs: the spec at index 2k and its list of positions at
                // 2k+1. For example, two matching properties give [specA, posA, specB, posB]. When
                // nothing matches the result is null, not an empty list.
                hits.Add(spec);
                hits.Add(positions);
            }
            return hits;
        }

        /// <summary>
        /// Replaces the hit-th occurrence (or, with single false, every occurrence) of a text in a
        /// property's value; true when the value changed.
        /// </summary>
        public bool replaceIn(string find, string replace, int propertyIndex, int hitIndex, ArrayList stringHits, bool single)
        {
            // propertyIndex indexes Properties, not the flat hit list from searchFor. A value that
            // isn't a string can't be replaced.
            if (propertyIndex < 0 || propertyIndex >= properties.Count)
                return false;
            PropertySpec spec = properties[propertyIndex];
            string value = ReadValue(spec) as string;
            if (value == null)
                return false;
            string result;
            if (single)
            {
                if (hitIndex < 0 || hitIndex >= stringHits.Count)
                    return false;
                // The stored position is checked again against the current value, ignoring case,
                // so a value that changed since the search gives false. For example, with value
                // "abcabc", find "bc", replace "X", hits [1,4] and hitIndex 1: at=4, 4+2≤6 and the
                // text matches, so the result is "abcaX".
                int at = (int)stringHits[hitIndex];
                if (at + find.Length > value.Length || string.Compare(value, at, find, 0, find.Length, StringComparison.OrdinalIgnoreCase) != 0)
                    return false;
                result = value.Substring(0, at) + replace + value.Substring(at + find.Length);
            }
            else
            {
                // Escape makes find literal, and doubling "$" keeps the replacement literal, so
                // replace "a$1" inserts "a$1" and not a group reference. Every occurrence is
                // replaced, ignoring case.
                result = System.Text.RegularExpressions.Regex.Replace(value, System.Text.RegularExpressions.Regex.Escape(find), replace.Replace("$", "$$"), System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            }
            // When nothing changes, for example because replace equals the matched text, nothing
            // is written and the result is false.
            if (result == value)
                return false;
            WriteValue(spec, result);
            return true;
        }

        /// <summary>Marks an element changed after an edit so its file saves it.</summary>
        public void markDirtyAndUpdate(object obj)
        {
            // Objects that aren't an ElementBase are ignored.
            ElementBase element = obj as ElementBase;
            if (element != null)
                element.SetIsModified();
        }

        #region IPropertyBag
        public void AddProperty(object obj, string memberName, string name, Type type, string category, string description, object defaultValue)
        {
            // Each overload appends one spec and does not check for duplicates. The order of the
            // calls is the order in which the grid receives the descriptors.
            properties.Add(new PropertySpecWithMemberNameAndObject(obj, memberName, name, type, category, description, defaultValue));
        }

        public void AddProperty(object obj, string memberName, string name, Type type, string category, string description, object defaultValue, bool readOnly)
        {
            properties.Add(new PropertySpecWithMemberNameAndObject(obj, memberName, name, type, category, description, defaultValue, readOnly));
        }

        public void AddProperty(object obj, string memberName, string name, Type type, string category, string description, object defaultValue, string typeEditor, PropertyConverters converter)
        {
            properties.Add(new PropertySpecWithMemberNameAndObject(obj, memberName, name, type, category, description, defaultValue, typeEditor, converter));
        }

        public void AddProperty(object obj, string memberName, string name, Type type, string category, string description, object defaultValue, string typeEditor, PropertyConverters converter, bool readOnly)
        {
            properties.Add(new PropertySpecWithMemberNameAndObject(obj, memberName, name, type, category, description, defaultValue, typeEditor, converter, readOnly));
        }

        public void AddProperty(object obj, string memberName, string name, Type type, string category, string description, object defaultValue, string typeEditor, PropertyConverters converter, string validator)
        {
            properties.Add(new PropertySpecWithMemberNameAndObject(obj, memberName, name, type, category, description, defaultValue, typeEditor, converter, validator));
        }
        #endregion

        #region ICustomTypeDescriptor
        AttributeCollection ICustomTypeDescriptor.GetAttributes() { return TypeDescriptor.GetAttributes(this, true); }
        string ICustomTypeDescriptor.GetClassName() { return TypeDescriptor.GetClassName(this, true); }
        string ICustomTypeDescriptor.GetComponentName() { return TypeDescriptor.GetComponentName(this, true); }
        TypeConverter ICustomTypeDescriptor.GetConverter() { return TypeDescriptor.GetConverter(this, true); }
        EventDescriptor ICustomTypeDescriptor.GetDefaultEvent() { return TypeDescriptor.GetDefaultEvent(this, true); }
        object ICustomTypeDescriptor.GetEditor(Type editorBaseType) { return TypeDescriptor.GetEditor(this, editorBaseType, true); }
        EventDescriptorCollection ICustomTypeDescriptor.GetEvents() { return TypeDescriptor.GetEvents(this, true); }
        EventDescriptorCollection ICustomTypeDescriptor.GetEvents(Attribute[] attributes) { return TypeDescriptor.GetEvents(this, attributes, true); }
        /// <summary>
        /// The grid passes the bag itself as the component. The descriptors ignore that argument
        /// and use the bag they captured.
        /// </summary>
        object ICustomTypeDescriptor.GetPropertyOwner(PropertyDescriptor pd) { return this; }

        PropertyDescriptor ICustomTypeDescriptor.GetDefaultProperty()
        {
            // With no DefaultProperty, or a name that matches no spec, the grid gets no default
            // property.
            PropertySpec spec = DefaultProperty == null ? null : properties.GetProperty(DefaultProperty);
            return spec == null ? null : new PropertySpecDescriptor(spec, this, spec.Name, null);
        }

        PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties() { return ((ICustomTypeDescriptor)this).GetProperties(new Attribute[0]); }

        PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties(Attribute[] attributes)
        {
            ArrayList descriptors = new ArrayList();
            // The descriptors and their attributes are built again on each call from the spec's
            // metadata, so specs added later appear the next time the grid asks.
            foreach (PropertySpec spec in properties)
            {
                ArrayList attrs = new ArrayList();
                if (spec.Category != null)
                    attrs.Add(new CategoryAttribute(spec.Category));
                if (spec.Description != null)
                    attrs.Add(new DescriptionAttribute(spec.Description));
                if (spec.EditorTypeName != null)
                    attrs.Add(new EditorAttribute(spec.EditorTypeName, typeof(System.Drawing.Design.UITypeEditor)));
                if (spec.ConverterTypeName != null)
                    attrs.Add(new TypeConverterAttribute(spec.ConverterTypeName));
                if (spec.ReadOnly)
                    attrs.Add(ReadOnlyAttribute.Yes);
                // The spec's own attributes come after the ones built from its metadata.
                if (spec.Attributes != null)
                    attrs.AddRange(spec.Attributes);
                descriptors.Add(new PropertySpecDescriptor(spec, this, spec.Name, (Attribute[])attrs.ToArray(typeof(Attribute))));
            }
            return new PropertyDescriptorCollection((PropertyDescriptor[])descriptors.ToArray(typeof(PropertyDescriptor)));
        }
        #endregion

        /// <summary>One property of the bag as the property grid sees it.</summary>
        private sealed class PropertySpecDescriptor : PropertyDescriptor
        {
            private readonly PropertySpec spec;
            private readonly PropertyBag bag;

            public PropertySpecDescriptor(PropertySpec spec, PropertyBag bag, string name, Attribute[] attrs) : base(name, attrs)
            {
                this.spec = spec;
                this.bag = bag;
            }

            public override Type ComponentType { get { return spec.GetType(); } }
            public override bool IsReadOnly { get { return spec.ReadOnly; } }
            /// <summary>
            /// When the type name doesn't resolve, the grid edits the property as a string.
            /// </summary>
            public override Type PropertyType { get { return Type.GetType(spec.TypeName) ?? typeof(string); } }
            /// <summary>
            /// With no reset and no serialization, the grid offers no Reset command and doesn't
            /// show values in bold as changed.
            /// </summary>
            public override bool CanResetValue(object component) { return false; }
            public override object GetValue(object component) { return bag.ReadValue(spec); }
            public override void ResetValue(object component) { }
            public override void SetValue(object component, object value) { bag.WriteValue(spec, value); }
            public override bool ShouldSerializeValue(object component) { return false; }
        }
    }

    /// <summary>
    /// A bag whose properties read and write the members of the elements that added them (the
    /// member named by each property, on the property's object).
    /// </summary>
    public class PropertyBagWithObjects : PropertyBag
    {
        public PropertyBagWithObjects(CustomizationSection uidResolver) : base(uidResolver) { }

        private static PropertyInfo Member(PropertySpecWithMemberNameAndObject spec)
        {
            // Returns null when the spec has no object or no member name, so such properties fall
            // back to the base bag's event-only behaviour.
            if (spec == null || spec.Obj == null || string.IsNullOrEmpty(spec.MemberName))
                return null;
            // Non-public instance properties are found as well, so elements can expose members
            // that aren't public to the grid.
            return spec.Obj.GetType().GetProperty(spec.MemberName, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
        }

        protected override void OnGetValue(PropertySpecEventArgs e)
        {
            PropertySpecWithMemberNameAndObject spec = e.Property as PropertySpecWithMemberNameAndObject;
            PropertyInfo member = Member(spec);
            // The member's value is read before the GetValue handlers run, so those handlers see
            // it and can still replace it.
            if (member != null && member.CanRead)
                e.Value = member.GetValue(spec.Obj, null);
            base.OnGetValue(e);
            RaiseAfterGetInternalValue(e);
        }

        protected override void OnSetValue(PropertySpecEventArgs e)
        {
            // Runs the BeforeSetValue handlers, the validator and the SetValue handlers first. A
            // veto set through e.Invalid then stops the member write.
            base.OnSetValue(e);
            if (e.Invalid)
                return;
            PropertySpecWithMemberNameAndObject spec = e.Property as PropertySpecWithMemberNameAndObject;
            PropertyInfo member = Member(spec);
            if (member != null && member.CanWrite)
            {
                object value = e.Value;
                // A value of another type is converted with the member type's converter. For
                // example, the string "12" becomes the int 12 for an int member.
                if (value != null && !member.PropertyType.IsInstanceOfType(value))
                    value = TypeDescriptor.GetConverter(member.PropertyType).ConvertFrom(value);
                member.SetValue(spec.Obj, value, null);
                // Only a member that was actually written raises AfterSetInternalValue and marks
                // its element modified.
                RaiseAfterSetInternalValue(e);
                markDirtyAndUpdate(spec.Obj);
            }
        }
    }
}
