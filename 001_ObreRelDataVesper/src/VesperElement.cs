using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ObreRel.Data.Vesper {

  /// <summary>
  /// Base class for the elements stored in a <see cref="VesperFile"/>.
  /// </summary>
  public abstract class VesperElement : IDisposable {
    #region VESPER ELEMENT PROPERTIES

    /// <summary>
    /// Tells the element type that this element <see cref="VesperElement.ElementType"/> represents.
    /// </summary>
    public virtual VesperElementType ElementType
    {
      get
      {
        return VesperElementType.Undefined;
      }
    }

    /// <summary>
    /// Tells the element's version of this element <see cref="VesperElement.ElementType"/> represents.
    /// </summary>
    public virtual Int32 ElementVersion
    {
      get
      {
        return 1;
      }
    }

    /// <summary>
    /// Gets a value indicating whether individual or only bulk reading is allowed.  
    /// If false, you can only read and write this element in conjunction with parent element.
    /// </summary>
    /// <value>True or false.</value>
    public virtual Boolean AllowIndividualReading
    {
      get
      {
        return false;
      }
    }

    /// <summary>
    /// Gets a value indicating whether individual selection is allowed.  
    /// </summary>
    /// <value>True or false.</value>
    public virtual Boolean AllowSelection
    {
      get
      {
        return false;
      }
    }
    #endregion

    #region VESPER ELEMENT VARIABLES

    /// <summary>
    /// Tells the version of this element <see cref="VesperElement.ElementType"/> that is currently stored
    /// in the file (if it is currently stored in the file).
    /// </summary>
    public Int32 StoredVersion { get; set; }

    /// <summary>
    /// Tells the starting file position in the file where this element is stored.
    /// </summary>
    public Int64 FilePosition { get; set; }

    /// <summary>
    /// Tells whether this element has been written to the file.
    /// </summary>
    public Boolean IsWritten { get; set; }

    /// <summary>
    /// Tells whether this element has been read from the file.
    /// </summary>
    public Boolean IsRead { get; set; }

    /// <summary>
    /// Tells whether this element has been selected.
    /// </summary>
    public Boolean IsSelected { get; set; }

    /// <summary>
    /// Tells the owner element or parent <see cref="VesperElement"/> 
    /// of this child element (<see cref="VesperElement.ElementType"/>).
    /// </summary>
    public VesperElement ParentElement { get; set; }    

    /// <summary>
    /// Tells the list of owned elements or child <see cref="VesperElement"/>'s 
    /// of this parent element (<see cref="VesperElement.ElementType"/>).
    /// </summary>
    public IList<VesperElement> Elements {
      // This is the live list, not a copy, so changes made through it affect this element
      // directly.
      get {
        return _elements;
      }
    }
    private readonly List<VesperElement> _elements = new List<VesperElement>();

    #endregion

    #region GENERIC VESPER ELEMENT DATA METHODS

    /// <summary>
    /// Constructs a new VesperElement.
    /// </summary>
    protected VesperElement() {
      // Initialize file position to an invalid value.
      FilePosition = - 1;
      // Initialize stored version to an invalid value.
      StoredVersion = -1;
      Initialize();
    }

    /// <summary>
    /// Resets only the file-tracking state. StoredVersion, IsSelected, ParentElement and the child
    /// list are not touched, so Clear with initialize keeps them.
    /// </summary>
    private void Initialize() {
      FilePosition = - 1;
      IsWritten = false;
      IsRead = false;
    }

    /// <summary>
    /// This method is part of the IDispose interface.  Child classes release their
    /// system resources explicitly by overriding <see cref="Dispose(Boolean)"/>.
    /// </summary>
    public void Dispose()
    {
      // Call our method that will do all the work.
      // Passing in true means that this is an explicit call for disposal.
      Dispose(true);
      // Since we explicitly disposed of the object, we should call GC.SupressFinalize,
      // so that this object will not be added to the finalization queue and called again.
      System.GC.SuppressFinalize(this);
    }

    /// <summary>
    /// This method should be overridden by classes that need to dispose of
    /// objects that they hold references to.
    /// </summary>
    /// <param name="disposing">True if disposing the object explicitly, false if automatically disposing from finalizer.</param>
    protected virtual void Dispose(Boolean disposing)
    {
    }

    /// <summary>
    /// Sets the child's parent, which adding through Elements does not do. The element is not
    /// removed from an earlier parent, and the same element can be added twice.
    /// </summary>
    public void AddElement(VesperElement element) {
      _elements.Add(element);
      element.ParentElement = this;
    }

    /// <summary>
    /// Returns null rather than an empty list when nothing matches, so callers must check for null.
    /// With recursion the order is depth-first: each matching child comes before its own matching
    /// descendants, then the next child.
    /// </summary>
    public IList<VesperElement> GetElements(VesperElementType elementType, bool recurse)
    {
      var results = new List<VesperElement>();

      // Iterate the child elements.
      for(var i = 0; i < _elements.Count; i++)
      {
        if(_elements[i].ElementType == elementType)
        {
          results.Add(_elements[i]);
        }
        if(recurse)
        {
          var recursiveItems = _elements[i].GetElements(elementType, recurse);
          // The recursive call returns null when a subtree has no matches, so AddRange must not
          // receive it.
          if(recursiveItems != null)
          {
            // Add recursive results to our results.
            results.AddRange(recursiveItems);
          }
        }
      }

      return (results.Count > 0) ? results : null;
    }
    #endregion

    #region VESPER ELEMENT FILE I/O METHODS

    /// <summary>
    /// Reads a <see cref="VesperElement"/> from the <see cref="VesperFile"/> that contains this structure.
    /// </summary>
    /// <param name="br">The binary reader</param>
    public virtual void Read(BinaryReader br)
    {
      Read(br, true);
    }

    /// <summary>
    /// The base version always throws, so a subclass that supports I/O must override this overload.
    /// The one-argument overload calls it with doublePrecision true.
    /// </summary>
    public virtual void Read(BinaryReader br, Boolean doublePrecision) {
      throw new VesperException(Localizer.Get("ExceptionNotImplemented"), VesperExceptionReason.FileIO);
    }

    /// <summary>
    /// Writes a <see cref="VesperElement"/> to the <see cref="VesperFile"/> that contains this structure.
    /// </summary>
    /// <param name="bw">The binary writer</param>
    public virtual void Write(BinaryWriter bw)
    {
      Write(bw, true);
    }

    /// <summary>
    /// The base version always throws, so a subclass must override this overload. The one-argument
    /// Write calls it with doublePrecision true.
    /// </summary>
    public virtual void Write(BinaryWriter bw, Boolean doublePrecision) {
      throw new VesperException(Localizer.Get("ExceptionNotImplemented"), VesperExceptionReason.FileIO);
    }
    #endregion

    #region VESPER ELEMENT MISCELLANEOUS METHODS

    /// <summary>
    /// Children are cleared first so they are reset or emptied before this list drops them. Removed
    /// children still point back to this element through ParentElement.
    /// </summary>
    public virtual void Clear(bool initialize, bool removeElements)
    {
      // propagate through child elements
      for(var i = 0; i < _elements.Count; i++)
      {
        _elements[i].Clear(initialize, removeElements);
      }
      if(removeElements)
      {
        _elements.Clear();
      }
      if(initialize)
      {
        Initialize();
      }
    }

    public virtual String AsString()
    {
      var sb = new StringBuilder();
      // Lines end with "\n" whatever the platform, and the text ends with a blank line so several
      // elements can be joined one after another.
      sb.AppendFormat("Allow Individual Reading : {0}\n", AllowIndividualReading);
      sb.AppendFormat("File Position : {0}\n", FilePosition);
      sb.AppendFormat("IsWritten : {0}\n", IsWritten);
      sb.AppendFormat("IsRead : {0}\n", IsRead);
      sb.AppendFormat("Element Count : {0}\n", _elements.Count);
      if(ParentElement != null)
      {
        sb.AppendFormat("Parent Element Type : {0}\n\n", ParentElement.ElementType);
      }
      else
      {
        sb.Append("Parent Element Type : null\n\n");
      }
      return sb.ToString();
    }
    #endregion
  }
}
