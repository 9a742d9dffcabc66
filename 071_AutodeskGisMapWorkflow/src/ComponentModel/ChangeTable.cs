/*
 * Two nested dictionary types hold recorded edits: ChangeTable maps a string key to a
 * PropertyChanges, and a PropertyChanges maps each property to its new value.
 */
using System.Collections.Generic;
using System.Reflection;
namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
  public class PropertyChanges : Dictionary<PropertyInfo, object>
  {
    public PropertyChanges() : base() { }
  }

  public class ChangeTable : Dictionary<string, PropertyChanges>
  {
    public ChangeTable() { }
  }
}
