using System;
using System.ComponentModel.Design.Serialization;
using System.Workflow.ComponentModel;
using System.Workflow.ComponentModel.Serialization;
using System.Text;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
  /// <summary>
  /// This is a dynamic property value serializer that serializes a WokflowParameterBindingCollection into a string.
  /// </summary>
  /// <seealso cref="WorkflowMarkupSerializer"/>
  public class DynamicPropertySerializer : WorkflowMarkupSerializer, IDesignerSerializationProvider
  {
    /// <summary>
    /// Overrides WorkflowMarkupSerializer.CanSerializeToString
    /// </summary>
    /// <param name="serializationManager"></param>
    /// <param name="value"></param>
    /// <returns></returns>
    protected override bool CanSerializeToString(WorkflowMarkupSerializationManager serializationManager, object value)
    {
      // Force this, otherwise designer doesn't ever call the serializer
      return true;
    }

    /// <summary>
    /// Overrides WorkflowMarkupSerializer.OnBeforeSerialize
    /// </summary>
    /// <param name="serializationManager"></param>
    /// <param name="obj"></param>
    protected override void OnBeforeSerialize(WorkflowMarkupSerializationManager serializationManager, object obj)
    {
      // Let XOML know how to serialize the value when encountering the property of this type
      serializationManager.AddSerializationProvider(this);
      // The provider is added before the base call and removed after it, so this serializer is
      // only used while this object is being processed.
      base.OnBeforeSerialize(serializationManager, obj);
    }

    /// <summary>
    /// Overrides WorkflowMarkupSerializer.OnAfterSerialize
    /// </summary>
    /// <param name="serializationManager"></param>
    /// <param name="obj"></param>
    protected override void OnAfterSerialize(WorkflowMarkupSerializationManager serializationManager, object obj)
    {
      base.OnAfterSerialize(serializationManager, obj);
      serializationManager.RemoveSerializationProvider(this);
    }

    /// <summary>
    /// Overrides WorkflowMarkupSerializer.OnBeforeDeserialize
    /// </summary>
    /// <param name="serializationManager"></param>
    /// <param name="obj"></param>
    protected override void OnBeforeDeserialize(WorkflowMarkupSerializationManager serializationManager, object obj)
    {
      // Let XOML know how to deserialize the value when encountering the property of this type
      serializationManager.AddSerializationProvider(this);
      base.OnBeforeDeserialize(serializationManager, obj);
    }

    /// <summary>
    /// Overrides WorkflowMarkupSerializer.OnAfterDeserialize
    /// </summary>
    /// <param name="serializationManager"></param>
    /// <param name="obj"></param>
    protected override void OnAfterDeserialize(WorkflowMarkupSerializationManager serializationManager, object obj)
    {
      base.OnAfterDeserialize(serializationManager, obj);
      serializationManager.RemoveSerializationProvider(this);
    }

    /// <summary>
    /// Overrides WorkflowMarkupSerializer.SerializeToString
    /// </summary>
    /// <param name="serializationManager"></param>
    /// <param name="value"></param>
    /// <returns></returns>
        protected override string SerializeToString(WorkflowMarkupSerializationManager serializationManager, object value)
    {
      // Output is "name:value" pairs joined by commas, for example "A:1,B:2". A name that contains
      // a comma, or a value whose text after a comma holds a colon, cannot be read back correctly.
      WorkflowParameterBindingCollection parameterBindings = (WorkflowParameterBindingCollection)value;
      
      StringBuilder writeBinds = new StringBuilder();
      // Turn into something
            
            foreach (WorkflowParameterBinding bind in parameterBindings)
            {
                writeBinds.Append( string.Format( "{0}:{1},", bind.ParameterName, bind.Value) );
            }
      if (writeBinds.Length > 0)
      {
        // Removes the trailing comma. An empty collection gives an empty string.
        writeBinds.Remove(writeBinds.Length - 1, 1);
      }
      return writeBinds.ToString();
    }
        
    /// <summary>
    /// Overrides WorkflowMarkupSerializer.DeserializeFromString
    /// </summary>
    /// <param name="serializationManager"></param>
    /// <param name="propertyType"></param>
    /// <param name="value"></param>
    /// <returns></returns>
    protected override object DeserializeFromString(WorkflowMarkupSerializationManager serializationManager, Type propertyType, string value)
    {
      // Each read creates a new MapSequence as the collection owner. Every binding value comes
      // back as a string.
      WorkflowParameterBindingCollection parameterBindings = new WorkflowParameterBindingCollection( new MapSequence() );
      string data = value;
      if (!string.IsNullOrEmpty(data))
      {
        string[] m = data.Split(',');
        for (var i = 0; i < m.Length;i++ )
        {
          string[] pv = m[i].Split(':');

          // A piece without a colon is the rest of the previous value, which contained a comma.
          if (pv.Length == 1)
          {
            if (parameterBindings.Count > 0)
              parameterBindings[parameterBindings.Count - 1].Value += "," + m[i];
            continue;
          }

          // With more than one colon, only the first colon splits the pair. For example
          // "File:c:\x.dwg" gives the name "File" and the value "c:\x.dwg".
          if (pv.Length != 2)
          {
              int splitPos = m[i].IndexOf(':');
              string parameterName = m[i].Substring(0, splitPos);
              string parameterValue = m[i].Substring(splitPos + 1, m[i].Length - splitPos - 1);

              pv[0] = parameterName;
              pv[1] = parameterValue;

              //////Some Keys may contain a ':' eg. FileName="c:\\xxx.dwg"
              //////So we need to be careful in splitting parameter name and value
          }    

           WorkflowParameterBinding bind = new WorkflowParameterBinding(pv[0]);
           bind.Value = pv[1];
           parameterBindings.Add(bind);
        }
      }
      return parameterBindings;
    }
    #region IDesignerSerializationProvider

    /// <summary>
    /// Overrides IDesignerSerializationProvider.GetSerializer
    /// </summary>
    /// <param name="manager"></param>
    /// <param name="currentSerializer"></param>
    /// <param name="objectType"></param>
    /// <param name="serializerType"></param>
    /// <returns></returns>
    public object GetSerializer(IDesignerSerializationManager manager, object currentSerializer, Type objectType, Type serializerType)
    {
      // Claims only parameter binding collections. For every other type it returns null, so other
      // serializers handle them.
      if (objectType == typeof(WorkflowParameterBindingCollection))
        return this;
      return null;
    }

    #endregion
  }
}
