using System;
using System.Collections.Generic;
using System.Xml;
using System.ComponentModel;
using System.Collections.Specialized;

namespace Autodesk.Gis.ObjectModels.LayerDefinition
{
  /// <summary>
  /// Abstract base class for object model.
  /// </summary>
  public abstract class LayerDefinitionObject : INotifyPropertyChanged
	{
    #region init
    /// <summary>
    /// Default constructor.
    /// </summary>
    public LayerDefinitionObject()
    {
      // Runs in every constructor, so subclasses can set up collections and hook their change
      // handlers before any XML is read into them.
      InitializeComplexMembers();
    }

    /// <summary>
    /// This constructor take an XmlNode as an argument and it builds 
    /// object from an XmlNode.  
    /// </summary>
    /// <param name="node">XmlNode</param>
		public LayerDefinitionObject(XmlNode node)
    {
      // The node is not read here; each subclass constructor walks its own child elements after
      // this base call returns.
      InitializeComplexMembers();
    }   
    #endregion

    /// <summary>
    /// Abstract method that every object in the object model implements users 
    /// this methods to build the dom structure.
    /// 
    /// </summary>
    /// <param name="doc">the XmlDocument being constructed </param>
    /// <param name="node">the parent element to add to</param>
    public abstract void AddToDom(XmlDocument doc, XmlElement node);

    /// <summary>
    /// This method traverses down the Dom structure and builds whole of 
    /// xml representation from the object model 
    /// </summary>
    /// <returns>String</returns>
    public String ToXml()
    {
      XmlDocument doc = new XmlDocument();

      // Get name of object type 
      string name = base.ToString().Substring(base.ToString().LastIndexOf('.') + 1);

      // Create documentElement
      XmlElement documentElement = doc.CreateElement(name, "");
      doc.AppendChild(documentElement);

      // Add object to dom
      this.AddToDom(doc, documentElement); 

      // This code cleans up all the indention in the xml for better formatting 
      System.IO.StringWriter sw = new System.IO.StringWriter();
      // The writer uses its default settings, so the output has no added indenting. A later
      // element of the same name overwrites an earlier one when the XML is read back.
      XmlTextWriter xtw = new XmlTextWriter(sw);
      doc.WriteTo(xtw);
      return sw.ToString();
    }
    
    /// <summary>
    /// abstract Clone method
    /// </summary>
    public abstract LayerDefinitionObject Clone();

    public event EventHandler ModelChanged;

    public event PropertyChangedEventHandler PropertyChanged;

    /// <summary>
    /// Raises PropertyChanged for binding and then ModelChanged for the parent chain. Both events
    /// carry the same args.
    /// </summary>
    protected void OnPropertyChanged(string info)
    {
      PropertyChangedEventArgs args = new PropertyChangedEventArgs(info);
      if (this.PropertyChanged != null)
          PropertyChanged(this, args);

      if (this.ModelChanged != null)
          ModelChanged(this, args);
    }

    /// <summary>
    /// Method to initialize complext members
    /// 
    /// Can be overridden in child classes
    /// </summary>
    protected virtual void InitializeComplexMembers() { }

    /// <summary>
    /// Handle collection changed events
    /// </summary>
    protected void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs args)
    {
      // Add event handlers to each new item of the collection
      if (args.Action == NotifyCollectionChangedAction.Add)
      {
        // The cast throws if an item is not a LayerDefinitionObject. Replace, Move and Reset fall
        // through without rewiring handlers, but they still raise ModelChanged below.
        foreach (LayerDefinitionObject newItem in args.NewItems)
          newItem.ModelChanged += new EventHandler(OnChildModelChanged);
      }
      // Remove event handlers from each item removed from the collection
      else if (args.Action == NotifyCollectionChangedAction.Remove)
      {
        foreach (LayerDefinitionObject oldItem in args.OldItems)
          oldItem.ModelChanged -= new EventHandler(OnChildModelChanged);
      }

      // send parent model changed event if necessary
      if (this.ModelChanged != null)
        this.ModelChanged(sender, args);
    }

    /// <summary>
    /// Handle child model changed events
    /// </summary>
    protected void OnChildModelChanged(object sender, EventArgs args)
    {
      // Forwards the original sender so listeners higher up see which object changed, not this
      // one.
      if (ModelChanged != null)
        ModelChanged(sender, args);
    }
  }
}
