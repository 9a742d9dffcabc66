using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;

namespace ObreRel.Civil3D.Export
{
  /// <summary>
  /// Base class for all Dynamite export classes
  /// </summary>
  public abstract class ExportElement : IDisplayNode
  {
    /// <summary>
    /// Whether this element has children
    /// </summary>
    protected bool elementIsNodeParent;
    /// <summary>
    /// Whether this element has children, same as elementIsNodeParent but this is a public property
    /// </summary>
    public bool IsNodeParent
    {
      get { return elementIsNodeParent; }
    }
    /// <summary>
    /// Set by the form when the user selects this element as reported in the element data file
    /// </summary>
    public bool IsSelected { get; set; }
    /// <summary>
    /// Set by the form when the user exports this element
    /// </summary>
    public bool IsExported { get; set; }
    /// <summary>
    /// Error condition reported on this element
    /// </summary>
    public string ErrorCondition { get; set; }
    /// <summary>
    /// Name of element, matches AutoCAD object name
    /// </summary>
    public string Name { get; set; }
    /// <summary>
    /// Description of element, matches AutoCAD object description if it exists
    /// </summary>
    public string Description { get; set; }
    /// <summary>
    /// AutoCAD object handle
    /// </summary>
    public string Handle { get; set; }
    /// <summary>
    /// AutoCAD drawing layer containing this object
    /// </summary>
    public string LayerName { get; set; }
    /// <summary>
    /// Time in MS spent extracting this element
    /// </summary>
    public float ExtractionTimeMs { get; set; }
    /// <summary>
    /// Element's export ID number
    /// </summary>
    public long ExportId { get; set; }
    /// <summary>
    /// TreeNode that the element displays in, so it can be updated
    /// </summary>
    public TreeNode Node { get; set; }
    /// <summary>
    /// Gets the element type.
    /// </summary>
    /// <value>The type of the element.</value>
    public virtual ExportElementType ElementType
    {
      get
      {
        return ExportElementType.Undefined;
      }
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ExportElement"/> class.
    /// </summary>
    protected ExportElement()
    {

    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ExportElement"/> class.
    /// </summary>
    /// <param name="name">The name.</param>
    /// <param name="handle">The handle.</param>
    /// <param name="description">The description.</param>
    /// <param name="layerName">Name of the layer.</param>
    protected ExportElement(string name, string handle, string description, string layerName)
    {
      Name = name;
      Handle = handle;
      Description = description;
      LayerName = layerName;
    }
    /// <summary>
    /// Writes a string in a format that is able to be read from the binary file when read back in
    /// A binary file can't be trusted for null end of strings
    /// </summary>
    /// <param name="bw">The BinaryWriter</param>
    /// <param name="text">The text.</param>
    public static void WriteBinString(BinaryWriter bw, string text)
    {
      // Null and empty both write a length of zero, so ReadBinString returns string.Empty for
      // either and a null never round-trips.
      if (string.IsNullOrEmpty(text))
      {
        int i = 0;
        bw.Write(i);
      }
      else
      {
        // The prefix is the char count, not the byte count; BinaryWriter encodes chars as UTF-8 by
        // default, so "é" writes length 1 but two bytes. The reader must use the same encoding.
        bw.Write(text.Length);
        bw.Write(text.ToCharArray());
      }
      // A zero byte always follows the text so ReadBinString can consume it; the layout is int32
      // length, chars, then 0x00. For "AB" that is 4 + 2 + 1 = 7 bytes.
      bw.Write((byte)0);
    }

    /// <summary>
    /// Writes all the ExportElement data
    /// </summary>
    /// <param name="bw">The binary writer used for writing the element data</param>
    public void WriteElementData(BinaryWriter bw)
    {
      // Field order here must match ReadElementData exactly, because the format has no tags and
      // any mismatch shifts every later field.
      WriteBinString(bw, ErrorCondition);
      WriteBinString(bw, Name);
      WriteBinString(bw, Description);
      WriteBinString(bw, Handle);
      WriteBinString(bw, LayerName);
      // ExportId is written as Int64 and ExtractionTimeMs as Single; ReadElementData must read
      // them with the same sizes.
      bw.Write(ExportId);
      bw.Write(ExtractionTimeMs);
    }

    /// <summary>
    /// Reads a string that was written by the WriteBinString method 
    /// </summary>
    /// <param name="br">The BinaryReader</param>
    /// <returns>The read string</returns>
    public static string ReadBinString(BinaryReader br)
    {
      string retVal = string.Empty;
      int ncnt = br.ReadInt32();
      // A zero or negative count reads no chars and yields string.Empty, though the terminator
      // byte is still consumed.
      if (ncnt > 0)
      {
        retVal = new string(br.ReadChars(ncnt));
      }
      br.ReadByte();						// consume the null terminator
      return retVal;
    }

    /// <summary>
    /// Reads all the ExportElement data
    /// </summary>
    /// <param name="br">The binary reader used to read the element data</param>
    public void ReadElementData(BinaryReader br)
    {
      ErrorCondition = ReadBinString(br);
      Name = ReadBinString(br);
      Description = ReadBinString(br);
      Handle = ReadBinString(br);
      LayerName = ReadBinString(br);
      ExportId = br.ReadInt64();
      ExtractionTimeMs = br.ReadSingle();
    }
    /// <summary>
    /// Writes a the entire object to a binary file stream starting with the object type
    /// </summary>
    /// <param name="bw">The binary writer</param>
    public virtual void Write(BinaryWriter bw)
    {
      // Each derived type must override Write and Read; the base throws so an element without a
      // format fails instead of writing partial data.
      throw new Exception("NOT IMPLEMENTED");
    }
    /// <summary>
    /// Reads the object from the binary file stream
    /// </summary>
    /// <param name="br">The binary reader</param>
    public virtual void Read(BinaryReader br)
    {
      throw new Exception("NOT IMPLEMENTED");
    }
    /// <summary>
    /// Converts this object to a string.
    /// This general method is included for debugging.  When a derived class overloads this method
    /// it creates a complete object dump string.
    /// </summary>
    /// <returns>A string containing the object properties or fields</returns>
    public virtual string AsString()
    {
      StringBuilder sb = new StringBuilder();
      sb.AppendFormat("ElementType     : {0}\n", ElementType);
      sb.AppendFormat("Export ID       : {0}\n", ExportId);
      sb.AppendFormat("IsNodeParent    : {0}\n", elementIsNodeParent);
      sb.AppendFormat("IsSelected      : {0}\n", IsSelected);
      sb.AppendFormat("IsExported      : {0}\n", IsExported);
      sb.AppendFormat("Error Condition : {0}\n", ErrorCondition);
      sb.AppendFormat("Name            : {0}\n", Name);
      sb.AppendFormat("Description     : {0}\n", Description);
      sb.AppendFormat("Handle          : {0}\n", Handle);
      sb.AppendFormat("LayerName       : {0}\n", LayerName);
      // The stored value is milliseconds and is shown in seconds, so 2500 is printed as 2.5.
      sb.AppendFormat("Extraction Time : {0} (sec)\n", ExtractionTimeMs / 1000f);
      sb.Append("-----------------\n\n");
      return sb.ToString();
    }
  }
}
