/*
 * Reads the override, button, pop menu, LSP file and panel set sections of a customization XML
 * document into objects and collections, moving through the XML with the inherited Reader. The
 * root readers walk the child elements of a collection element and add each object read; most keep
 * only those whose IsCompatible is true. The item readers build a new object, take its attributes
 * first and then its child elements, and pass nested elements to the other readers here. Every
 * method starts on its element's start tag and ends past its end tag, so a caller can call
 * MoveToContent and go on with the next sibling. Revision children are stored in one of two
 * properties, chosen by comparing CUIParser.currentFileVersion with PostRioFileVer.
 */
#nullable disable
using System.Xml;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization;

internal partial class CuiSerializationReader : XmlSerializationReader
{

  /// <summary>
  /// Returns the macro reference string from a MenuItem element by passing its first MacroRef child
  /// to ReadMacroRef. The result is null when there is no such child, when the element is empty, or
  /// when a nullable nil element is read. Every caller in this class passes isNullable false and
  /// checkType true.
  /// </summary>
  private string ReadMacroID(bool isNullable, bool checkType)
  {
    // With isNullable true, ReadNull consumes an xsi:nil element and the method returns at once
    // without reading attributes or children.
    if (isNullable && this.ReadNull())
      return null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      // The casts to object make these reference comparisons, so a name matches only when it is
      // the same string instance held in the id field. When the element has no xsi:type the check
      // is passed.
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id33_MenuItem)
        throw this.CreateUnknownTypeException(xsiType);
    }
    string str = null;
    // A slot is set once its child has been consumed, so a repeated child takes the unknown
    // branch. Only slot 1 is used in this method.
    bool[] flagArray = new bool[3]{ false, false, false };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(str);
    }
    this.Reader.MoveToElement();
    // For an empty element, Skip moves the reader past it and str is still null, so null is
    // returned.
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return str;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        // Only the first MacroRef child is read. A second one goes to UnknownNode and the value
        // from the first is kept.
        if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id32_MacroRef)
        {
          str = this.ReadMacroRef(false, true);
          flagArray[1] = true;
        }
        else
          this.UnknownNode(str);
      }
      else
        this.UnknownNode(str);
      // MoveToContent skips comments, processing instructions and insignificant whitespace, so the
      // loop test sees the next element or the closing tag.
      this.Reader.MoveToContent();
    }
    // Consuming the end tag leaves the reader on the node after this element, which is where the
    // caller expects it.
    this.ReadEndElement();
    return str;
  }

  /// <summary>
  /// The result comes only from an attribute whose local name and namespace match id119_MenuMacroID
  /// and id54_Item. Child content is never used: each child node goes to UnknownNode, and a missing
  /// attribute gives null.
  /// </summary>
  private string ReadMacroRef(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id32_MacroRef)
        throw this.CreateUnknownTypeException(xsiType);
    }
    string str = null;
    bool[] flagArray = new bool[2]{ false, false };
    while (this.Reader.MoveToNextAttribute())
    {
      // Name and namespace are both compared by reference. An attribute with the right name in
      // another namespace goes to the unknown branch, and so does a second matching attribute once
      // slot 1 is set.
      if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id119_MenuMacroID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        str = this.Reader.Value;
        flagArray[1] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(str);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return str;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      this.UnknownNode(str);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return str;
  }

  /// <summary>
  /// Fills the caller's collection with the Override children, each read by Read38_Override and
  /// added only when IsCompatible is true. Other children go to UnknownNode.
  /// </summary>
  private void Read37_OverrideRoot(
    bool isNullable,
    bool checkType,
    TemporaryOverrideCollection o)
  {
    if (isNullable && this.ReadNull())
      return;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id31_OverrideRoot)
        throw this.CreateUnknownTypeException(xsiType);
    }
    while (this.Reader.MoveToNextAttribute())
    {
      if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(o);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
    }
    else
    {
      this.Reader.ReadStartElement();
      this.Reader.MoveToContent();
      while (this.Reader.NodeType != XmlNodeType.EndElement)
      {
        if (this.Reader.NodeType == XmlNodeType.Element)
        {
          if ((object) this.Reader.LocalName == (object) this.id30_Override)
          {
            // With no collection to fill, Skip still moves past the whole Override subtree, so the
            // reader stays on the next sibling.
            if (o == null)
            {
              this.Reader.Skip();
            }
            else
            {
              TemporaryOverride to = this.Read38_Override(false, true);
              if (to.IsCompatible)
                o.Add(to);
            }
          }
          else
            this.UnknownNode(o);
        }
        else
          this.UnknownNode(o);
        this.Reader.MoveToContent();
      }
      this.ReadEndElement();
    }
  }

  /// <summary>
  /// Builds a TemporaryOverride from its UID attribute and from Revision, ModifiedRev, Key, Name,
  /// Description and OverrideItem children. The children may come in any order, and each branch
  /// below is picked by local name.
  /// </summary>
  private TemporaryOverride Read38_Override(bool isNullable, bool checkType)
  {
    // Counts the OverrideItem children so that the first can be told apart from the later ones.
    int overrideItemsRead = 0;
    if (isNullable && this.ReadNull())
      return (TemporaryOverride) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id30_Override)
        throw this.CreateUnknownTypeException(xsiType);
    }
    TemporaryOverride temporaryOverride = new TemporaryOverride();
    // Slots mark what has been read: 0 Revision, 1 Key, 2 Name, 3 Description, 4 the UID
    // attribute. Slot 5 is not set here.
    bool[] flagArray = new bool[6]
    {
      false,
      false,
      false,
      false,
      false,
      false
    };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[4] && (object) this.Reader.LocalName == (object) this.id71_UID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        temporaryOverride.ElementID = this.Reader.Value;
        flagArray[4] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(temporaryOverride);
    }
    // MoveToElement returns the reader from the last attribute to the element node, so
    // IsEmptyElement and ReadStartElement act on the element itself.
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return temporaryOverride;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        // Only the first Revision child is taken. The ModifiedRev branch below has no flag, so
        // each ModifiedRev replaces SerializedRevision, and a later one wins.
        if (!flagArray[0] && (object) this.Reader.LocalName == (object) this.id3_Revision)
        {
          // For a file older than PostRioFileVer, Revision fills SerializedRevision; otherwise it
          // fills CompatibilityRevision. In a newer file, a Revision followed by a ModifiedRev
          // fills both properties. In an older file both go to SerializedRevision, and the later
          // element wins.
          if (CUIParser.currentFileVersion < this.PostRioFileVer)
          {
            temporaryOverride.SerializedRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
          else
          {
            temporaryOverride.CompatibilityRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
        }
        else if ((object) this.Reader.LocalName == (object) this.id3_ModifiedRev)
          temporaryOverride.SerializedRevision = this.Read3_Revision(false, true);
        else if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id120_Key)
        {
          // Read39_OverrideKey builds the key from its Code attribute.
          temporaryOverride.Key = this.Read39_OverrideKey(false, true);
          flagArray[1] = true;
        }
        else if (!flagArray[2] && (object) this.Reader.LocalName == (object) this.id75_Name)
        {
          // Name and Description are each read as an XlateString, and only the first of each is
          // kept.
          temporaryOverride.SerializedName = this.Read11_XlateString(false, true);
          flagArray[2] = true;
        }
        else if (!flagArray[3] && (object) this.Reader.LocalName == (object) this.id80_Description)
        {
          temporaryOverride.SerializedDescription = this.Read11_XlateString(false, true);
          flagArray[3] = true;
        }
        else if (this.Reader.LocalName.CompareTo(this.id28_OverrideItem) == 0)
        {
          // Unlike the other branches, this match compares string values with CompareTo instead of
          // comparing references. The first OverrideItem becomes DownOverride, and every later one
          // is assigned to UpOverride. With three items, the third replaces the second.
          if (overrideItemsRead == 0)
          {
            temporaryOverride.DownOverride = this.Read40_OverrideItem(false, true);
            ++overrideItemsRead;
          }
          else
          {
            temporaryOverride.UpOverride = this.Read40_OverrideItem(false, true);
            ++overrideItemsRead;
          }
        }
        else
          this.UnknownNode(temporaryOverride);
      }
      else
        this.UnknownNode(temporaryOverride);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return temporaryOverride;
  }

  /// <summary>
  /// The Code attribute is read before the object exists because it is passed to the OverrideKey
  /// constructor. For that reason unknown attributes are reported with a null object, and a missing
  /// Code attribute gives the constructor null.
  /// </summary>
  private OverrideKey Read39_OverrideKey(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (OverrideKey) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id29_OverrideKey)
        throw this.CreateUnknownTypeException(xsiType);
    }
    string code = null;
    bool[] flagArray = new bool[2]{ false, false };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id121_Code && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        code = this.Reader.Value;
        flagArray[1] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(null);
    }
    // The key is built before the empty-element test, so an empty Key element still returns an
    // object.
    OverrideKey o = new OverrideKey(code);
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return o;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    // A key has no child content of its own, so every node inside it goes to UnknownNode.
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      this.UnknownNode(o);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return o;
  }

  /// <summary>
  /// Builds an OverrideItem. Its KeyState attribute is stored as an unparsed string in
  /// SerializedKeyState, and its first MenuItem child becomes MacroID through ReadMacroID.
  /// </summary>
  private OverrideItem Read40_OverrideItem(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (OverrideItem) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id28_OverrideItem)
        throw this.CreateUnknownTypeException(xsiType);
    }
    OverrideItem overrideItem = new OverrideItem();
    // Slot 1 marks the MenuItem child and slot 2 the KeyState attribute. Slots 0 and 3 are not set
    // here.
    bool[] flagArray = new bool[4]
    {
      false,
      false,
      false,
      false
    };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[2] && (object) this.Reader.LocalName == (object) this.id122_KeyState && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        overrideItem.SerializedKeyState = this.Reader.Value;
        flagArray[2] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(overrideItem);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return overrideItem;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id33_MenuItem)
        {
          overrideItem.MacroID = this.ReadMacroID(false, true);
          flagArray[1] = true;
        }
        else
          this.UnknownNode(overrideItem);
      }
      else
        this.UnknownNode(overrideItem);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return overrideItem;
  }

  /// <summary>
  /// Sets the collection prefix from buttonType before any attribute or child is read, so the
  /// prefix is in place even when the root element is empty. Then it adds each compatible
  /// ButtonGroup child.
  /// </summary>
  private void Read41_ButtonRoot(
    bool isNullable,
    bool checkType,
    CuiSerializationReader.ButtonType buttonType,
    ButtonGroupCollection o)
  {
    if (isNullable && this.ReadNull())
      return;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id27_ButtonRoot)
        throw this.CreateUnknownTypeException(xsiType);
    }
    // MouseButton maps to BUTTONPREFIX.AUX and DigitizerButton to BUTTONPREFIX.BUTTONS. For any
    // other value, o is rebound to a new local collection, so the groups read below are added to
    // that collection and not to the caller's.
    switch (buttonType)
    {
      case CuiSerializationReader.ButtonType.MouseButton:
        o._internalPrefix = BUTTONPREFIX.AUX;
        break;
      case CuiSerializationReader.ButtonType.DigitizerButton:
        o._internalPrefix = BUTTONPREFIX.BUTTONS;
        break;
      default:
        o = new ButtonGroupCollection();
        break;
    }
    while (this.Reader.MoveToNextAttribute())
    {
      if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(o);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
    }
    else
    {
      this.Reader.ReadStartElement();
      this.Reader.MoveToContent();
      while (this.Reader.NodeType != XmlNodeType.EndElement)
      {
        if (this.Reader.NodeType == XmlNodeType.Element)
        {
          if ((object) this.Reader.LocalName == (object) this.id26_ButtonGroup)
          {
            if (o == null)
            {
              this.Reader.Skip();
            }
            else
            {
              // Each group is read in full by Read42_ButtonGroup, and it is added only when
              // IsCompatible is true.
              ButtonGroup bg = this.Read42_ButtonGroup(false, true);
              if (bg.IsCompatible)
                o.Add(bg);
            }
          }
          else
            this.UnknownNode(o);
        }
        else
          this.UnknownNode(o);
        this.Reader.MoveToContent();
      }
      this.ReadEndElement();
    }
  }

  /// <summary>
  /// Builds a ButtonGroup from its UID attribute and from Revision, ModifiedRev, Alias and
  /// ButtonItem children. Only Revision is limited to one occurrence; Alias and ButtonItem children
  /// gather in document order.
  /// </summary>
  private ButtonGroup Read42_ButtonGroup(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (ButtonGroup) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id26_ButtonGroup)
        throw this.CreateUnknownTypeException(xsiType);
    }
    ButtonGroup buttonGroup = new ButtonGroup();
    // Slot 0 marks the Revision child and slot 3 the UID attribute. Slots 1 and 2 are not set
    // here.
    bool[] flagArray = new bool[4]
    {
      false,
      false,
      false,
      false
    };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[3] && (object) this.Reader.LocalName == (object) this.id71_UID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        buttonGroup.ElementID = this.Reader.Value;
        flagArray[3] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(buttonGroup);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return buttonGroup;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        // Each Alias child is appended by ReadElementString, which returns the element's text and
        // moves past its end tag. It throws XmlException if the Alias has child elements.
        if (!flagArray[0] && (object) this.Reader.LocalName == (object) this.id3_Revision)
        {
          // Same version routing as in Read38_Override: files older than PostRioFileVer fill
          // SerializedRevision, newer ones fill CompatibilityRevision.
          if (CUIParser.currentFileVersion < this.PostRioFileVer)
          {
            buttonGroup.SerializedRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
          else
          {
            buttonGroup.CompatibilityRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
        }
        else if ((object) this.Reader.LocalName == (object) this.id3_ModifiedRev)
          buttonGroup.SerializedRevision = this.Read3_Revision(false, true);
        else if ((object) this.Reader.LocalName == (object) this.id123_Alias)
          buttonGroup.Aliases.Add(this.Reader.ReadElementString());
        else if ((object) this.Reader.LocalName == (object) this.id25_ButtonItem)
        {
          // When the group exposes no ButtonItems collection, each ButtonItem subtree is skipped
          // whole, so the reader still reaches the group's end tag.
          if (buttonGroup.ButtonItems == null)
          {
            this.Reader.Skip();
          }
          else
          {
            // Items that are not IsCompatible are read in full but dropped, so the reader moves
            // past them either way.
            ButtonItem buttonItem = this.Read43_ButtonItem(false, true);
            if (buttonItem.IsCompatible)
              buttonGroup.ButtonItems.Add(buttonItem);
          }
        }
        else
          this.UnknownNode(buttonGroup);
      }
      else
        this.UnknownNode(buttonGroup);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return buttonGroup;
  }

  /// <summary>
  /// Builds a ButtonItem from its UID attribute, its Revision and ModifiedRev children and its
  /// first MenuItem child, which gives MacroID through ReadMacroID.
  /// </summary>
  private ButtonItem Read43_ButtonItem(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (ButtonItem) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id25_ButtonItem)
        throw this.CreateUnknownTypeException(xsiType);
    }
    ButtonItem buttonItem = new ButtonItem();
    // Slots: 0 Revision, 1 MenuItem, 3 the UID attribute. Slot 2 is not set here.
    bool[] flagArray = new bool[4]
    {
      false,
      false,
      false,
      false
    };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[3] && (object) this.Reader.LocalName == (object) this.id71_UID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        buttonItem.ElementID = this.Reader.Value;
        flagArray[3] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(buttonItem);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return buttonItem;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        if (!flagArray[0] && (object) this.Reader.LocalName == (object) this.id3_Revision)
        {
          // The Revision child is routed by file version as in the other item readers. A repeated
          // Revision takes the unknown branch.
          if (CUIParser.currentFileVersion < this.PostRioFileVer)
          {
            buttonItem.SerializedRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
          else
          {
            buttonItem.CompatibilityRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
        }
        else if ((object) this.Reader.LocalName == (object) this.id3_ModifiedRev)
          buttonItem.SerializedRevision = this.Read3_Revision(false, true);
        else if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id33_MenuItem)
        {
          buttonItem.MacroID = this.ReadMacroID(false, true);
          flagArray[1] = true;
        }
        else
          this.UnknownNode(buttonItem);
      }
      else
        this.UnknownNode(buttonItem);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return buttonItem;
  }

  /// <summary>
  /// Accepts an xsi:type naming either id24_PopMenuRoot or id_ContextPopMenuRoot, so one reader
  /// serves both root elements. It adds each compatible PopMenu child to the caller's collection.
  /// </summary>
  private void Read44_PopMenuRoot(bool isNullable, bool checkType, PopMenuCollection o)
  {
    if (isNullable && this.ReadNull())
      return;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id24_PopMenuRoot && (object) xsiType.Name != (object) this.id_ContextPopMenuRoot)
        throw this.CreateUnknownTypeException(xsiType);
    }
    while (this.Reader.MoveToNextAttribute())
    {
      if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(o);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
    }
    else
    {
      this.Reader.ReadStartElement();
      this.Reader.MoveToContent();
      while (this.Reader.NodeType != XmlNodeType.EndElement)
      {
        if (this.Reader.NodeType == XmlNodeType.Element)
        {
          if ((object) this.Reader.LocalName == (object) this.id23_PopMenu)
          {
            // Each PopMenu is read by Read45_PopMenu and added only when IsCompatible is true.
            PopMenu pm = this.Read45_PopMenu(false, true);
            if (pm.IsCompatible)
              o.Add(pm);
          }
          else
            this.UnknownNode(o);
        }
        else
          this.UnknownNode(o);
        this.Reader.MoveToContent();
      }
      this.ReadEndElement();
    }
  }

  /// <summary>
  /// Builds a PopMenu from attributes and child elements. The mnemonic, mnemonicIndex and diesel
  /// attributes are not stored on the menu; they are kept in locals and used only to adjust the
  /// text of the Name child.
  /// </summary>
  private PopMenu Read45_PopMenu(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (PopMenu) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id23_PopMenu)
        throw this.CreateUnknownTypeException(xsiType);
    }
    PopMenu popMenu = new PopMenu();
    PopMenuItemCollection itemCollection = popMenu.PopMenuItems;
    // Slots used here: 0 Revision, 2 Name, 3 Description, 6 mnemonic, 7 mnemonicIndex, 8 UID, 9
    // diesel. The rest stay false.
    bool[] flagArray = new bool[10];
    // -1 stands for a missing mnemonicIndex attribute and is what FixupLegacyName receives in that
    // case.
    int mnemonicIndex = -1;
    string label = null;
    string quadaTorDsl = null;
    // All attributes are read before any child element, so these locals hold their final values by
    // the time the Name child is handled below.
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[6] && (object) this.Reader.LocalName == (object) this.id126_mnemonic && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        label = this.Reader.Value;
        flagArray[6] = true;
      }
      else if (!flagArray[7] && (object) this.Reader.LocalName == (object) this.id127_mnemonicIndex && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        // XmlConvert.ToInt32 throws FormatException for text that is not an integer and
        // OverflowException for a value outside the Int32 range.
        mnemonicIndex = XmlConvert.ToInt32(this.Reader.Value);
        flagArray[7] = true;
      }
      else if (!flagArray[8] && (object) this.Reader.LocalName == (object) this.id71_UID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        popMenu.ElementID = this.Reader.Value;
        flagArray[8] = true;
      }
      else if (!flagArray[9] && (object) this.Reader.LocalName == (object) this.id128_diesel && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        quadaTorDsl = this.Reader.Value;
        flagArray[9] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(popMenu);
    }
    this.Reader.MoveToElement();
    // An empty PopMenu returns here. The attribute locals are never applied, because there is no
    // Name child to apply them to.
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return popMenu;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        if (!flagArray[0] && (object) this.Reader.LocalName == (object) this.id3_Revision)
        {
          if (CUIParser.currentFileVersion < this.PostRioFileVer)
          {
            popMenu.SerializedRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
          else
          {
            popMenu.CompatibilityRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
        }
        else if ((object) this.Reader.LocalName == (object) this.id3_ModifiedRev)
          popMenu.SerializedRevision = this.Read3_Revision(false, true);
        else if ((object) this.Reader.LocalName == (object) this.id123_Alias)
          popMenu.Aliases.Add(this.Reader.ReadElementString());
        else if (!flagArray[2] && (object) this.Reader.LocalName == (object) this.id75_Name)
        {
          XlateString xlateString = this.Read11_XlateString(false, true);
          // The Name text goes through FixupLegacyName with the three attribute values before it
          // is stored. When those attributes are missing, FixupLegacyName receives null, -1 and
          // null.
          xlateString.Text = XlateStringRef.FixupLegacyName(xlateString.Text, mnemonicIndex, label, quadaTorDsl);
          popMenu.SerializedName = xlateString;
          flagArray[2] = true;
        }
        else if (!flagArray[3] && (object) this.Reader.LocalName == (object) this.id80_Description)
        {
          popMenu.SerializedDescription = this.Read11_XlateString(false, true);
          flagArray[3] = true;
        }
        else if ((object) this.Reader.LocalName == (object) this.id22_PopMenuItem)
        {
          // PopMenuItem and PopMenuRef children go into the same collection in document order.
          // When PopMenuItems is null, both kinds are skipped whole.
          if (itemCollection == null)
          {
            this.Reader.Skip();
          }
          else
          {
            PopMenuItemBase popMenuItemBase = this.Read46_PopMenuItem(false, true);
            if (popMenuItemBase.IsCompatible)
              itemCollection.Add(popMenuItemBase);
          }
        }
        else if ((object) this.Reader.LocalName == (object) this.id21_PopMenuRef)
        {
          if (itemCollection == null)
          {
            this.Reader.Skip();
          }
          else
          {
            PopMenuItemBase popMenuItemBase = this.Read47_PopMenuRef(false, true);
            if (popMenuItemBase.IsCompatible)
              itemCollection.Add(popMenuItemBase);
          }
        }
        else
          this.UnknownNode(popMenu);
      }
      else
        this.UnknownNode(popMenu);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return popMenu;
  }

  /// <summary>
  /// Builds a PopMenuItem. The strDiesel, mnemonic and mnemonicIndex attributes are kept unchanged
  /// in the Old properties, and the NameRef and first MenuItem children give the name reference and
  /// MacroID.
  /// </summary>
  private PopMenuItem Read46_PopMenuItem(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (PopMenuItem) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id22_PopMenuItem)
        throw this.CreateUnknownTypeException(xsiType);
    }
    PopMenuItem popMenuItem = new PopMenuItem();
    // Slots used here: 0 Revision, 1 NameRef, 4 strDiesel, 5 mnemonic, 6 mnemonicIndex, 7 UID, 8
    // MenuItem, 9 Loader. Slots 2 and 3 stay false.
    bool[] flagArray = new bool[10];
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[4] && (object) this.Reader.LocalName == (object) this.id130_strDiesel && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        popMenuItem.OldDieselString = this.Reader.Value;
        flagArray[4] = true;
      }
      else if (!flagArray[5] && (object) this.Reader.LocalName == (object) this.id126_mnemonic && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        popMenuItem.OldMnemonic = this.Reader.Value;
        flagArray[5] = true;
      }
      else if (!flagArray[6] && (object) this.Reader.LocalName == (object) this.id127_mnemonicIndex && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        // As in Read45_PopMenu, a value that is not an integer throws here, and that ends the
        // whole read.
        popMenuItem.OldMnemonicIndex = XmlConvert.ToInt32(this.Reader.Value);
        flagArray[6] = true;
      }
      else if (!flagArray[7] && (object) this.Reader.LocalName == (object) this.id71_UID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        popMenuItem.ElementID = this.Reader.Value;
        flagArray[7] = true;
      }
      else if (!flagArray[9] && (object) this.Reader.LocalName == (object) this.id_Loader && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        popMenuItem.Loader = this.Reader.Value;
        flagArray[9] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(popMenuItem);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return popMenuItem;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        if (!flagArray[0] && (object) this.Reader.LocalName == (object) this.id3_Revision)
        {
          // A Revision child is routed by file version into SerializedRevision or
          // CompatibilityRevision. ModifiedRev children always replace SerializedRevision.
          if (CUIParser.currentFileVersion < this.PostRioFileVer)
          {
            popMenuItem.SerializedRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
          else
          {
            popMenuItem.CompatibilityRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
        }
        else if ((object) this.Reader.LocalName == (object) this.id3_ModifiedRev)
          popMenuItem.SerializedRevision = this.Read3_Revision(false, true);
        else if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id132_NameRef)
        {
          // Only the first NameRef is read through ReadMM_XlateStringRef, which takes its UID and
          // xlate attributes and its text.
          popMenuItem.SerializedNameRef = this.ReadMM_XlateStringRef(false, true);
          flagArray[1] = true;
        }
        else if (!flagArray[8] && (object) this.Reader.LocalName == (object) this.id33_MenuItem)
        {
          popMenuItem.MacroID = this.ReadMacroID(false, true);
          flagArray[8] = true;
        }
        else
          this.UnknownNode(popMenuItem);
      }
      else
        this.UnknownNode(popMenuItem);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return popMenuItem;
  }

  /// <summary>
  /// Builds an XlateStringRef from its UID and xlate attributes and its text content. Child
  /// elements go to UnknownNode, and an empty element leaves Text unset.
  /// </summary>
  private XlateStringRef ReadMM_XlateStringRef(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (XlateStringRef) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id22_XlateStringRef)
        throw this.CreateUnknownTypeException(xsiType);
    }
    XlateStringRef xlateStringRef = new XlateStringRef();
    bool[] flagArray = new bool[4]
    {
      false,
      false,
      false,
      false
    };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id71_UID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        xlateStringRef.UID = this.Reader.Value;
        flagArray[1] = true;
      }
      else if (!flagArray[2] && (object) this.Reader.LocalName == (object) this.id76_xlate && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        // XmlConvert.ToBoolean accepts true, false, 1 and 0 and throws FormatException for any
        // other text.
        xlateStringRef.xlate = XmlConvert.ToBoolean(this.Reader.Value);
        flagArray[2] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(xlateStringRef);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return xlateStringRef;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      // str is reset on each pass. When text is split by a child element, each run overwrites
      // Text, so the last run read is the one kept.
      string str = null;
      if (this.Reader.NodeType == XmlNodeType.Element)
        this.UnknownNode(xlateStringRef);
      else if (this.Reader.NodeType == XmlNodeType.Text || this.Reader.NodeType == XmlNodeType.CDATA || this.Reader.NodeType == XmlNodeType.Whitespace || this.Reader.NodeType == XmlNodeType.SignificantWhitespace)
      {
        str = this.ReadString(str);
        xlateStringRef.Text = str;
      }
      else
        this.UnknownNode(xlateStringRef);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return xlateStringRef;
  }

  /// <summary>
  /// Builds a PopMenuRef. Its pUID attribute becomes MenuReference and its UID attribute becomes
  /// ElementID, and only Revision and ModifiedRev children are recognised.
  /// </summary>
  private PopMenuRef Read47_PopMenuRef(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return (PopMenuRef) null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id21_PopMenuRef)
        throw this.CreateUnknownTypeException(xsiType);
    }
    PopMenuRef popMenuRef = new PopMenuRef();
    // Slots: 0 Revision, 1 pUID, 2 UID.
    bool[] flagArray = new bool[3]{ false, false, false };
    while (this.Reader.MoveToNextAttribute())
    {
      if (!flagArray[1] && (object) this.Reader.LocalName == (object) this.id81_pUID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        popMenuRef.MenuReference = this.Reader.Value;
        flagArray[1] = true;
      }
      else if (!flagArray[2] && (object) this.Reader.LocalName == (object) this.id71_UID && (object) this.Reader.NamespaceURI == (object) this.id54_Item)
      {
        popMenuRef.ElementID = this.Reader.Value;
        flagArray[2] = true;
      }
      else if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(popMenuRef);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
      return popMenuRef;
    }
    this.Reader.ReadStartElement();
    this.Reader.MoveToContent();
    while (this.Reader.NodeType != XmlNodeType.EndElement)
    {
      if (this.Reader.NodeType == XmlNodeType.Element)
      {
        if (!flagArray[0] && (object) this.Reader.LocalName == (object) this.id3_Revision)
        {
          // The Revision child is routed by file version in the same way as in the other item
          // readers here.
          if (CUIParser.currentFileVersion < this.PostRioFileVer)
          {
            popMenuRef.SerializedRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
          else
          {
            popMenuRef.CompatibilityRevision = this.Read3_Revision(false, true);
            flagArray[0] = true;
          }
        }
        else if ((object) this.Reader.LocalName == (object) this.id3_ModifiedRev)
          popMenuRef.SerializedRevision = this.Read3_Revision(false, true);
        else
          this.UnknownNode(popMenuRef);
      }
      else
        this.UnknownNode(popMenuRef);
      this.Reader.MoveToContent();
    }
    this.ReadEndElement();
    return popMenuRef;
  }

  /// <summary>
  /// Adds the text of each LSPFile child to the caller's collection as a string. Other children go
  /// to UnknownNode.
  /// </summary>
  private void Read_LSPFiles(bool isNullable, bool checkType, LspFileCollection o)
  {
    if (isNullable && this.ReadNull())
      return;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id_LSPFiles)
        throw this.CreateUnknownTypeException(xsiType);
    }
    while (this.Reader.MoveToNextAttribute())
    {
      if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(o);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
    }
    else
    {
      this.Reader.ReadStartElement();
      this.Reader.MoveToContent();
      while (this.Reader.NodeType != XmlNodeType.EndElement)
      {
        if (this.Reader.NodeType == XmlNodeType.Element)
        {
          if ((object) this.Reader.LocalName == (object) this.id_LSPFile)
          {
            // Read_LSPFile is called here with isNullable false, so a value that reaches this test
            // comes from ReadElementContentAsString.
            string str = this.Read_LSPFile(false, true);
            if (str != null)
              o.Add(str);
          }
          else
            this.UnknownNode(o);
        }
        else
          this.UnknownNode(o);
        this.Reader.MoveToContent();
        // An empty element other than LSPFile reached after an item is skipped here, before the
        // loop test. Empty LSPFile elements reach Read_LSPFile in any position.
        if (this.Reader.IsEmptyElement && (object) this.Reader.LocalName != (object) this.id_LSPFile)
          this.Reader.Skip();
      }
      this.ReadEndElement();
    }
  }

  /// <summary>
  /// Has no attribute or child loop. ReadElementContentAsString returns the element's text, which
  /// is an empty string for an empty element, and moves past the end tag. It throws XmlException if
  /// the element contains child elements.
  /// </summary>
  private string Read_LSPFile(bool isNullable, bool checkType)
  {
    if (isNullable && this.ReadNull())
      return null;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id_LSPFile)
        throw this.CreateUnknownTypeException(xsiType);
    }
    return this.Reader.ReadElementContentAsString();
  }

  /// <summary>
  /// Adds each PanelSet child read by Read_PanelSet to the caller's collection when IsCompatible is
  /// true. Other children and attributes go to UnknownNode.
  /// </summary>
  private void Read_PanelSetRoot(bool isNullable, bool checkType, PanelSetCollection o)
  {
    if (isNullable && this.ReadNull())
      return;
    if (checkType)
    {
      XmlQualifiedName xsiType = this.GetXsiType();
      if (xsiType != (XmlQualifiedName) null && (object) xsiType.Name != (object) this.id143_PanelSetRoot)
        throw this.CreateUnknownTypeException(xsiType);
    }
    while (this.Reader.MoveToNextAttribute())
    {
      if (!this.IsXmlnsAttribute(this.Reader.Name))
        this.UnknownNode(o);
    }
    this.Reader.MoveToElement();
    if (this.Reader.IsEmptyElement)
    {
      this.Reader.Skip();
    }
    else
    {
      this.Reader.ReadStartElement();
      this.Reader.MoveToContent();
      while (this.Reader.NodeType != XmlNodeType.EndElement)
      {
        if (this.Reader.NodeType == XmlNodeType.Element)
        {
          if ((object) this.Reader.LocalName == (object) this.id_PanelSet)
          {
            // Read_PanelSet consumes the whole PanelSet element, so MoveToContent after it lands
            // on the next sibling or on the root's end tag.
            PanelSet p = this.Read_PanelSet(false, true);
            if (p.IsCompatible)
              o.Add(p);
          }
          else
            this.UnknownNode(o);
        }
        else
          this.UnknownNode(o);
        this.Reader.MoveToContent();
      }
      this.ReadEndElement();
    }
  }
}
