/*
 * Wraps an existing PropertyDescriptor so that the property grid shows the property under a
 * localized name and with a read-only flag chosen at construction. Value reads, writes, resets,
 * serialization checks and type queries are all forwarded unchanged to the wrapped descriptor.
 */
using System;
using System.ComponentModel;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{

    // This class may be used to make a property read-only when its
    // instance is part of the selected objects displayed in Grid.
    internal class CustomizedPropertyDescriptor : PropertyDescriptor
	{
		PropertyDescriptor baseDescriptor;
		bool readOnly;

        public CustomizedPropertyDescriptor(PropertyDescriptor baseDescriptor, bool readOnly) : base(baseDescriptor)
		{
			this.baseDescriptor = baseDescriptor;
			this.readOnly = readOnly;
		}

        /// <summary>
        /// This overload keeps the wrapped descriptor's own read-only state instead of overriding
        /// it.
        /// </summary>
        public CustomizedPropertyDescriptor(PropertyDescriptor baseDescriptor) : base(baseDescriptor)
		{
			this.baseDescriptor = baseDescriptor;
			this.readOnly = baseDescriptor.IsReadOnly;
		}

		public override bool CanResetValue(object component)
		{
			return baseDescriptor.CanResetValue(component);
		}

		public override object GetValue(object component)
		{
			return baseDescriptor.GetValue(component);
		}

		public override Type PropertyType
		{
			get { return baseDescriptor.PropertyType; }
		}

		public override Type ComponentType
		{
			get { return baseDescriptor.ComponentType; }
		}

		public override string DisplayName
		{
			get
			{
                // The lookup key is "DisplayName." followed by the property name; for a property
                // named Order, the key is "DisplayName.Order". Only an empty-string result falls
                // back to the raw name.
                string displayName = LocalizedStrings.GetString("DisplayName." + Name);
                if (displayName != "")
                    return displayName;
                else
                    return Name;

            }
		}

		public override bool IsReadOnly
		{
			// Set once in the constructor and never changed afterwards.
			get { return readOnly; }
		}

		public override void SetValue(object component, object value)
		{
			baseDescriptor.SetValue(component, value);
		}

		public override void ResetValue(object component)
		{
			baseDescriptor.ResetValue(component);
		}

        public override bool ShouldSerializeValue(object component)
		{
			return baseDescriptor.ShouldSerializeValue(component);
		}

	} // class CustomizedPropertyDescriptor
}
