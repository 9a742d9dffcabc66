/*
 * Wraps an existing PropertyDescriptor so that its labels appear translated. Every value, type and
 * reset member forwards to the wrapped descriptor, while DisplayName and Description are looked up
 * through LocalizedStrings.
 */
using System;
using System.ComponentModel;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor {
    public class LocalizedPropertyDescriptor : PropertyDescriptor {
        private PropertyDescriptor baseDescriptor;

        public LocalizedPropertyDescriptor(PropertyDescriptor baseDescriptor)
            : base(baseDescriptor)
        {
            this.baseDescriptor = baseDescriptor;
        }

        public override bool CanResetValue(object component)
        {
            return baseDescriptor.CanResetValue(component);
        }
        
        public override object GetValue(object component)
        {
            return baseDescriptor.GetValue(component);
        }

        public override Type PropertyType{
            get{
                return baseDescriptor.PropertyType;
            }
        }


        public override Type ComponentType{
            get{
                return baseDescriptor.ComponentType;
            }
        }


        public override bool IsReadOnly{
            get{
                return baseDescriptor.IsReadOnly;
            }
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
        
        public override string DisplayName
        {
            get
            {
                // The wrapped descriptor's display name is used as a resource key.
                // LocalizedStrings returns an empty string when that key has no entry, so an
                // untranslated property shows a blank name.
                return LocalizedStrings.GetString(base.DisplayName);
            }
        }

        public override string Description
        {
            get
            {
                // Uses the same lookup for the description text, and a missing key also gives an
                // empty string.
                return LocalizedStrings.GetString(base.Description);
            }
        }
    }
}
