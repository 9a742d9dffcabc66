using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;
using System.Collections;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey.UI.Utils
{
  /// <summary>
  /// Holds the value of a survey object property together with its null and dirty states.
  /// </summary>
  public class SurveyProperty
  {
    private bool isNull;
    private bool isRetNull;
    private bool isDirty;
    private object svValue;

    /// <summary>
    /// Creates an instance of SurveyProperty class
    /// </summary>
    public SurveyProperty()
    {
      // A new empty property starts as null and dirty, so Save writes it unless IsDirty is
      // cleared.
      this.isDirty = true;
      this.isRetNull = false;
      this.isNull = true;
      this.svValue = null;
    }

    /// <summary>
    /// Creates an instance of SurveyProperty class
    /// </summary>
    /// <param name="isNull">notifies whether the value is a null value of the DBNull type</param>
    /// <param name="svValue">the actual value of the property</param>
    public SurveyProperty(bool isNull, object svValue)
    {
      this.isDirty = true;
      // A null svValue forces the null state, and a null state discards any value passed in.
      this.isNull = svValue == null ? true : isNull;
      this.svValue = this.isNull ? null : svValue;
    }

    /// <summary>
    /// Gets/Sets a bool valies indicatin whether the object is null.
    /// </summary>
    [Browsable(false)]
    public bool IsNull
    {
      get { return this.isNull; }
      set
      {
        // Only a real change marks the property dirty. Switching to null also drops the stored
        // value.
        if (this.isNull != value)
        {
          this.isDirty = true;

          this.isNull = value;
          if(value)
            this.svValue = null;
        }
      }
    }

    /// <summary>
    /// Gets/Sets an actual value
    /// </summary>
    [Browsable(false)]
    public object Value
    {
      get { return this.svValue; }
      set
      {
        // This is a reference comparison, so assigning a newly boxed but equal value still marks
        // the property dirty.
        if (this.svValue != value)
        {
          this.isDirty = true;

          this.svValue = value;
          this.isNull = value == null;
        }
      }
    }

    /// <summary>
    /// Converts object to string
    /// </summary>
    /// <returns></returns>
    public override string ToString()
    {
      if (this.isNull)
      {
        // A null property displays the localized null text unless ReturnNullValue asks for a real
        // null.
        if (!isRetNull)
          return LocalizedStrings.GetString("NullUIString");
        else
          return null;
      }

      return this.svValue.ToString();
    }

    public bool ReturnNullValue
    {
      get { return this.isRetNull; }
      set { this.isRetNull = value; }
    }

    public bool IsDirty
    {
      get { return this.isDirty; }
      set { this.isDirty = value; }
    }
  }

  /// <summary>
  /// used to implement accouple of public methods and properties
  /// to represent Survey BaseShape or BaseTable associated classes as serializable descriptions 
  /// </summary>
  public abstract class SurveyBaseExp : ISurveyBase
  {
    /// <summary>
    /// Gets the wrapped survey object
    /// </summary>
    [Browsable(false)]
    public abstract object SurveyObject
    {
      get;
    }

    /// <summary>
    /// Both caches are keyed by member name and are emptied only by ClearCachedAttributes.
    /// </summary>
    private Hashtable values = new Hashtable();
    private Hashtable customValues = new Hashtable();

    /// <summary>
    /// Creates an instance of SurveyBaseExp class
    /// </summary>
    public SurveyBaseExp()
    {
    }

    #region Public properties
    /// <summary>
    /// Gets/Sets SurveyProperty object
    /// </summary>
    /// <param name="name">the name of Survey type value</param>
    /// <returns>SurveyProperty object</returns>
    /// <remarks>
    /// In Survey database there are not null values, that return null value in case of DBNull value.
    /// For that kind of obbjects there is a special kind of definition of SurveyProperty object,
    /// that processes all of this and treat value of the object as a null.
    /// </remarks>
    public SurveyProperty this[string name]
    {
      get
      {
        SurveyProperty loc = values[name] as SurveyProperty;
        // Loads on first access. IsNull(name) is asked first, and the getter is invoked only for
        // non-null members.
        if (loc == null)
        {
          Type type = SurveyObject.GetType();
          object retVal;
          if (!(bool)type.InvokeMember("IsNull", BindingFlags.InvokeMethod, null, SurveyObject, new object[] { name }))
          {
            retVal = type.InvokeMember(name, BindingFlags.GetProperty, null, SurveyObject, null);
            loc = new SurveyProperty(false, retVal);
          }
          else
            loc = new SurveyProperty(true, null);
          // A freshly loaded value matches the object, so it starts clean and Save skips it until
          // it is changed.
          loc.IsDirty = false;
          values.Add(name, loc);
        }
        return loc;
      }
      set
      {
        // Reading first guarantees the entry exists. A null value clears the cached property,
        // making it null and dirty. A non-null value replaces the entry, so the replacement's own
        // IsDirty decides whether Save writes it.
        SurveyProperty loc = this[name];
        if (value == null)
          loc.Value = value;
        else
          values[name] = value;
      }
    }

    /// <summary>
    /// Gets container custom object
    /// </summary>
    /// <param name="retAsType">the object that contains container</param>
    /// <param name="name">the name of custom object</param>
    /// <returns></returns>
    public object GetCurstomValue(Type retAsType, string name)
    {
      object retVal = customValues[name];

      // Null results are cached too. The ContainsKey check keeps a cached null from triggering
      // another reflective load.
      if (retVal == null && !customValues.ContainsKey(name))
      {
        Type type = SurveyObject.GetType();
        object res = type.InvokeMember(name, BindingFlags.GetProperty, null, SurveyObject, null);
        if (res != null)
        {
          ICollection coll = res as ICollection;

          // single object creation
          if(coll == null)
          {
            // For a single object, retAsType needs a constructor taking object; without one the
            // cached result is null.
            ConstructorInfo constr = retAsType.GetConstructor(new Type[] { typeof(object) });
            retVal = retAsType.IsEnum ? res : (constr == null ? null : constr.Invoke(new object[] { res }));
          }
          else
          {
            // collection of objects
            int count = (int)res.GetType().InvokeMember("Count",
              System.Reflection.BindingFlags.GetProperty, null, res, null);

            if (count != 0)
            {
              Type elemType = retAsType.GetElementType();
              ConstructorInfo constr = elemType.GetConstructor(new Type[] { typeof(object) });
              if (constr != null)
              {
                object[] array = Array.CreateInstance(elemType, count) as object[];
                int index = 0;
                foreach (object obj in coll)
                {
                  array[index++] = constr.Invoke(new object[] { obj });
                }

                retVal = array;
              }
            }
          }
        }
        customValues.Add(name, retVal);
      }

      return retVal;
    }

    #endregion Public properties

    #region Public functions

    public void CheckKeyValue(SurveyProperty svProp)
    {
      Type type = SurveyObject.GetType();
      // InvokeMember wraps any exception thrown by CheckKeyValue in a TargetInvocationException.
      type.InvokeMember("CheckKeyValue", System.Reflection.BindingFlags.InvokeMethod, null, SurveyObject, new object[] { svProp.Value });
    }

    /// <summary>
    /// Saves changed values to SurveyObject
    /// </summary>
    public virtual void Save()
    {
      Save(false);
    }

    /// <summary>
    /// Saves changed values to SurveyObject with option to save all values or values for update only
    /// </summary>
    /// <param name="updateOnly">if true then ONLY update application data of SurveyObject (such as key fields)</param>
    public void Save(bool updateOnly)
    {
      Type type = SurveyObject.GetType();
      // The order matters: dirty values are written first, then the object is saved, then cached
      // nested containers are saved.
      foreach (DictionaryEntry ent in values)
      {
        SurveyProperty svProp = ent.Value as SurveyProperty;
        if(svProp != null && svProp.IsDirty)
        {
          try
          {
            // Null values go through SetNull with the member name. Other values go through the
            // property setter of the same name.
            if (svProp.IsNull)
              type.InvokeMember("SetNull", System.Reflection.BindingFlags.InvokeMethod, null, SurveyObject, new object[] { ent.Key });
            else
              type.InvokeMember(ent.Key.ToString(), System.Reflection.BindingFlags.SetProperty, null, SurveyObject, new object[] { svProp.Value });
            svProp.IsDirty = false;
          }
          catch (Exception exc)
          {
            // A failed write is logged and stays dirty, so the next Save retries it. The remaining
            // properties are still written.
            System.Console.WriteLine(exc);
            svProp.IsDirty = true;
          }
        }
      }

      if(!updateOnly)
        type.InvokeMember("Save", System.Reflection.BindingFlags.InvokeMethod, null, SurveyObject, null);

      foreach (DictionaryEntry obj in this.customValues)
      {
        SurveyBaseExp container = obj.Value as SurveyBaseExp;
        if (container != null)
          container.Save();
        else
        {
          ICollection collection = obj.Value as ICollection;
          if (collection != null)
            foreach (object iter in collection)
            {
              container = iter as SurveyBaseExp;
              if (container != null)
                container.Save();
            }
        }
      }
    }

    /// <summary>
    /// Clears cached attributes that will be loaded on another gettinng value requests
    /// </summary>
    public void ClearCachedAttributes()
    {
      // This also drops unsaved edits, since dirty properties live only in these caches.
      values.Clear();
      customValues.Clear();
    }

    /// <summary>
    /// Sets available properties of an instance of SurveyBaseExp class to readonly mode
    /// </summary>
    /// <param name="isReadOnly">true if to set readonly mode, else false</param>
    public void SetReadOnlyObject(bool isReadOnly)
    {
      PropertyDescriptorCollection properties =
        TypeDescriptor.GetProperties(this.GetType());

      foreach (PropertyDescriptor p in properties)
      {
        // Only browsable properties that already carry a ReadOnlyAttribute are switched.
        // Properties without the attribute keep their state.
        if (p.IsBrowsable)
        {
          ReadOnlyAttribute attr =
            p.Attributes[typeof(ReadOnlyAttribute)] as ReadOnlyAttribute;

          if (attr != null)
          {
            // ReadOnlyAttribute exposes no setter, so its private field is changed through
            // reflection (Mono's is the property's backing field).
            FieldInfo fi = attr.GetType().GetField("isReadOnly", BindingFlags.NonPublic | BindingFlags.Instance)
              ?? attr.GetType().GetField("<IsReadOnly>k__BackingField", BindingFlags.NonPublic | BindingFlags.Instance);
            fi.SetValue(attr, isReadOnly, BindingFlags.NonPublic | BindingFlags.Instance, null, null);

            // Nested ISurveyBase values are switched recursively, but only when their property
            // carries the attribute.
            if (p.PropertyType.GetInterface("ISurveyBase") != null)
            {
              ISurveyBase psb = p.GetValue(this) as ISurveyBase;
              if (psb != null)
                psb.SetReadOnlyObject(isReadOnly);
            }
          }
        }
      }
    }

    /// <summary>
    /// Checks the value with given type.
    /// </summary>
    /// <param name="svProp">the value to check with a given type</param>
    /// <param name="type">the type for the type of the value to be compared with</param>
    public void CheckValueForType(SurveyProperty svProp, Type type)
    {
      // Null properties and types not listed below pass without a check.
      if (svProp == null || svProp.IsNull)
        return;

      try
      {
        // Numbers are parsed from ToString with invariant culture, so "1.5" is accepted as a
        // double whatever the UI culture.
        if (type.Equals(typeof(int)))
          int.Parse(svProp.ToString(), NumberStyles.Integer, NumberFormatInfo.InvariantInfo);
        else if (type.Equals(typeof(double)))
          double.Parse(svProp.ToString(), NumberStyles.Number, NumberFormatInfo.InvariantInfo);
        else if (type.Equals(typeof(float)))
          float.Parse(svProp.ToString(), NumberStyles.Number, NumberFormatInfo.InvariantInfo);
        else if (type.Equals(typeof(long)))
          long.Parse(svProp.ToString(), NumberStyles.Integer, NumberFormatInfo.InvariantInfo);
        else if (type.Equals(typeof(short)))
          short.Parse(svProp.ToString(), NumberStyles.Integer, NumberFormatInfo.InvariantInfo);
        else if (type.Equals(typeof(decimal)))
          decimal.Parse(svProp.ToString(), NumberStyles.Number, NumberFormatInfo.InvariantInfo);
        else if (type.Equals(typeof(char)))
          char.Parse(svProp.ToString());
        else if (type.Equals(typeof(byte)))
          byte.Parse(svProp.ToString());
        else if (type.Equals(typeof(bool)))
          bool.Parse(svProp.ToString());
      }
      catch (Exception ex)
      {
        // The type name loses its namespace in the message, so "System.Int32" is shown as "Int32".
        // The original exception is kept as InnerException.
        throw new Exception(string.Format(
          LocalizedStrings.GetString("ExcInvalidValueForType"), svProp.ToString(),
          type.ToString().Replace("System.", "")), ex);
      }
    }

    #endregion Public functions
  }
}
