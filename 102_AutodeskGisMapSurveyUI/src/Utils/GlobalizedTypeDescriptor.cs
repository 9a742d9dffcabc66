using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  /// <summary>
  /// The GlobalizedTypeDescriptionProvider class gets localized names of custom type members for Property Grid.
  /// </summary>
  public sealed class GlobalizedTypeDescriptionProvider : TypeDescriptionProvider
  {
    #region Private members

    /// <summary>
    /// The dictionary of TypeDescriptor objects.
    /// </summary>
    private static readonly Dictionary<Type, ICustomTypeDescriptor> descriptors = new Dictionary<Type, ICustomTypeDescriptor>();
    #endregion

    #region Constructors

    /// <summary>
    /// The first constructor for GlobalizedTypeDescriptionProvider class.
    /// </summary>
    public GlobalizedTypeDescriptionProvider()
      : this(typeof(object))
    {
    }

    /// <summary>
    /// The second constructor for GlobalizedTypeDescriptionProvider class.
    /// </summary>
    /// <param name="type">The base type</param>
    public GlobalizedTypeDescriptionProvider(Type type)
      : this(TypeDescriptor.GetProvider(type))
    {
    }

    /// <summary>
    /// The third constructor for GlobalizedTypeDescriptionProvider class.
    /// </summary>
    /// <param name="parent">The TypeDescriptionProvider object</param>
    public GlobalizedTypeDescriptionProvider(TypeDescriptionProvider parent)
      : base(parent)
    {
    }
    #endregion

    #region Get the type of model's properties

    /// <summary>
    /// The method TypeDescriptionProvider.GetTypeDescriptor.
    /// </summary>
    /// <param name="objectType">The type of the member</param>
    /// <param name="instance">The object of the member that needs to describe</param>
    public sealed override ICustomTypeDescriptor GetTypeDescriptor(Type objectType, object instance)
    {
      // The lock serializes lookups on the static dictionary, which every provider instance
      // shares.
      lock (descriptors)
      {
        ICustomTypeDescriptor descriptor;

        if (!descriptors.TryGetValue(objectType, out descriptor))
        {
          // Any failure while wrapping falls back to the parent's descriptor, so the grid still
          // shows the properties under their unlocalized names.
          try
          {
            descriptor = new GlobalizedTypeDescriptor(base.GetTypeDescriptor(objectType, instance));
          }
          catch (Exception)
          {
            return base.GetTypeDescriptor(objectType, instance);
          }
        }

        return descriptor;
      }
    }
    #endregion
  }

  /// <summary>
  /// The GlobalizedTypeDescriptor class described how to override an existing provider and return a provider for localized strings.
  /// </summary>
  internal sealed class GlobalizedTypeDescriptor : CustomTypeDescriptor
  {
    /// <summary>
    /// The collections of member's properties.
    /// </summary>
    private readonly PropertyDescriptorCollection propertyCollections;

    /// <summary>
    /// The internal constructor for GlobalizedTypeDescriptor class.
    /// </summary>
    /// <param name="parent">The TypeDescriptor object of member</param>
    internal GlobalizedTypeDescriptor(ICustomTypeDescriptor parent)
      : base(parent)
    {
      // The collection is built once in the constructor. Properties added to the parent afterwards
      // are not reflected.
      PropertyDescriptorCollection properties = parent.GetProperties();
      PropertyDescriptor[] descriptors = new PropertyDescriptor[properties.Count];

      int i = 0;

      foreach (PropertyDescriptor descriptor in properties)
      {
        descriptors[i++] = new GlobalizedPropertyDescriptor(descriptor);
      }

      // Passing true makes the collection read-only, so callers cannot add or remove descriptors
      // from it.
      propertyCollections = new PropertyDescriptorCollection(descriptors, true);
    }

    /// <summary>
    /// The method overrides TypeDescriptor.GetProperties.
    /// </summary>
    /// <param name="attributes">The collection of properties the parent class</param>
    public sealed override PropertyDescriptorCollection GetProperties(Attribute[] attributes)
    {
      // Returns the same wrapped collection whatever attribute filter is passed.
      return propertyCollections;
    }

    /// <summary>
    /// The method overrides TypeDescriptor.GetProperties.
    /// </summary>
    public sealed override PropertyDescriptorCollection GetProperties()
    {
      return propertyCollections;
    }
  }

  /// <summary>
  /// PropertyDescriptor overridden by the GlobalizedTypeDescriptor.
  /// </summary>
  internal class GlobalizedPropertyDescriptor : PropertyDescriptor
  {
    /// <summary>
    /// The PropertyDescriptor object.
    /// </summary>
    private readonly PropertyDescriptor root;

    /// <summary>
    /// The constructor of the GlobalizedPropertyDescriptor.
    /// </summary>
    /// <param name="root">The PropertyDescriptor object</param>
    public GlobalizedPropertyDescriptor(PropertyDescriptor root)
      : base(root)
    {
      this.root = root;
    }

    /// <summary>
    /// The method overrides PropertyDescriptor.DisplayName.
    /// </summary>
    public override string DisplayName
    {
        get
        {
            GlobalizedNameAttribute nameAttr =
                root.Attributes[typeof(GlobalizedNameAttribute)] as GlobalizedNameAttribute;

            // A GlobalizedNameAttribute with a non-empty Name wins. A null or empty Name falls
            // back to the wrapped descriptor's DisplayName.
            if (nameAttr != null && !string.IsNullOrEmpty(nameAttr.Name))
            {
                return nameAttr.Name;
            }

            return root.DisplayName;
        }
    }

    /// <summary>
    /// The method PropertyDescriptor.CanResetValue.
    /// </summary>
    /// <param name="component">The component to test for reset capability</param>
    public override bool CanResetValue(object component)
    {
      return root.CanResetValue(component);
    }

    /// <summary>
    /// The method overrides PropertyDescriptor.ComponentType.
    /// </summary>
    public override Type ComponentType
    {
      get
      {
        return root.ComponentType;
      }
    }

    /// <summary>
    /// The method PropertyDescriptor.GetValue.
    /// </summary>
    /// <param name="component">The component with the property value that is to be retrieved</param>
    public override object GetValue(object component)
    {
      return root.GetValue(component);
    }

    /// <summary>
    /// The method overrides PropertyDescriptor.IsReadOnly.
    /// </summary>
    public override bool IsReadOnly
    {
      get
      {
        return root.IsReadOnly;
      }
    }

    /// <summary>
    /// The method overrides PropertyDescriptor.PropertyType.
    /// </summary>
    public override Type PropertyType
    {
      get
      {
        return root.PropertyType;
      }
    }

    /// <summary>
    /// The method PropertyDescriptor.ResetValue.
    /// </summary>
    /// <param name="component">The component with the property value that is to be reset</param>
    public override void ResetValue(object component)
    {
      root.ResetValue(component);
    }

    /// <summary>
    /// The method overrides PropertyDescriptor.SetValue.
    /// </summary>
    /// <param name="component">The component with the property value that is to be set</param>
    /// <param name="value">The new value</param>
    public override void SetValue(object component, object value)
    {
      root.SetValue(component, value);
    }

    /// <summary>
    /// The method PropertyDescriptor.ShouldSerializeValue.
    /// </summary>
    /// <param name="component">The component with the property value to be examined for persistence</param>
    public override bool ShouldSerializeValue(object component)
    {
      return root.ShouldSerializeValue(component);
    }
  }
}
