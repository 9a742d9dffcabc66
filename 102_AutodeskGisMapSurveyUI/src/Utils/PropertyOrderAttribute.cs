using System;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  /// <summary>
  /// The PropertyOrderAttribute class, used to specify the order in which properties are displayed in the PropertyGrid control.
  /// </summary>
  [AttributeUsage(AttributeTargets.Property)]
  public class PropertyOrderAttribute : Attribute
  {
    /// <summary>
    /// The order of a property.
    /// </summary>
    private int order;

    /// <summary>
    /// The constructor of the PropertyOrderAttribute class.
    /// </summary>
    /// <param name="order">Specifies the order in which properties are displayed in the PropertyGrid control.</param>
    public PropertyOrderAttribute(int order)
    {
      // Fixed at construction; there is no setter, so the order comes only from the attribute
      // argument.
      this.order = order;
    }

    /// <summary>
    /// Gets the order of a of a property.
    /// </summary>
    public int Order
    {
      get
      {
        return order;
      }
    }
  }

  /// <summary>
  /// The PropertyOrderPair class, used to sort a collection in the PropertyGrid control by the PropertyOrderAttribute objects containing it.
  /// </summary>
  public class PropertyOrderPair : IComparable
  {
    /// <summary>
    /// The order of a property.
    /// </summary>
    private int order;

    /// <summary>
    /// The name of a property.
    /// </summary>
    private string name;

    /// <summary>
    /// The constructor of the PropertyOrderPair class.
    /// </summary>
    /// <param name="name">The name of a property.</param>
    /// <param name="order">The order of a property.</param>
    public PropertyOrderPair(string name, int order)
    {
      this.order = order;
      this.name = name;
    }

    /// <summary>
    /// Gets the name of a property.
    /// </summary>
    public string Name
    {
      get
      {
        return name;
      }
    }

    /// <summary>
    /// The method IComparable.CompareTo.
    /// </summary>
    public int CompareTo(object obj)
    {
      // The argument must be a PropertyOrderPair. Any other type throws InvalidCastException, and
      // null throws NullReferenceException.
      int innerOrder = ((PropertyOrderPair)obj).order;

      if (innerOrder == order)
      {
        string innerName = ((PropertyOrderPair)obj).name;
        // String.Compare uses the current culture, so the order of names with equal Order can vary
        // with the UI language.
        return String.Compare(name, innerName);
      }
      else if (innerOrder > order)
      {
        return -1;
      }
      else
      {
        return 1;
      }
    }
  }
}
