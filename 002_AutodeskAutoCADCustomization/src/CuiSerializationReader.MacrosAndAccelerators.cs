/*
 * Reads the macro and accelerator parts of a customization XML document into an object model, one
 * method per element kind, each moving the shared Reader past the element it was given.
 * Read23_MenuGroup fills a caller's MenuGroup, collects its MacroGroup children and passes its
 * first MenuRoot to Read29_MenuRoot, which routes each section to a reader and a collection on
 * that same group. Macros flow from MacroGroup to MenuMacro to Macro, with tooltips and image
 * names below them; accelerators flow from AcceleratorRoot to MenuAccelerator to Accelerator to a
 * key combo. Revision elements are placed according to CUIParser.currentFileVersion, which must be
 * set before reading, and items whose IsCompatible is false are read and then dropped.
 */
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.ComponentModel;
using System.Security.Permissions;
namespace Autodesk.AutoCAD.Customization {
    internal partial class CuiSerializationReader : XmlSerializationReader {
        
    /// <summary>
    /// Maps the toggle attribute text with an exact, case-sensitive match; any other text, such as
    /// "On", falls back to on instead of throwing, unlike Read28_MacroType.
    /// </summary>
    private MenuBarToggle Read_MenuBarToggle(string s) {
        switch (s) {
        case @"on":
            return MenuBarToggle.on;
        case @"off":
            return MenuBarToggle.off;
        }
        return MenuBarToggle.on;
    }
    
    /// <summary>
    /// Same lenient mapping as Read_MenuBarToggle: "Model", "Layout" and "ignore" match exactly,
    /// and anything else, such as "layout", yields Model rather than an error.
    /// </summary>
    private ModelLayoutIgnoreToggle Read64_ModelLayoutIgnoreToggle(string s) {
        switch (s) {
        case @"Model":
            return ModelLayoutIgnoreToggle.Model;
        case @"Layout":
            return ModelLayoutIgnoreToggle.Layout;
        case @"ignore":
            return ModelLayoutIgnoreToggle.ignore;
        }
        return ModelLayoutIgnoreToggle.Model;
    }
    
    /// <summary>
    /// Fills the caller's MenuGroup rather than creating one, so the caller owns the instance and
    /// its collections. Attributes are read first, then children: every MacroGroup is appended to
    /// MacroGroups, and only the first MenuRoot is read, straight into this group. With isNullable
    /// set, an element marked nil returns at once and leaves the group unchanged. When checkType is
    /// set, an explicit xsi:type naming any other type throws, while an element with no xsi:type
    /// passes.
    /// </summary>
    private void Read23_MenuGroup(MenuGroup o, bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            // Names are compared by reference rather than by text. This works because XmlReader
            // hands back names atomized in its NameTable, so every id field must hold the same
            // atomized string, or no branch would ever match.
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id5_MenuGroup))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        // Read once before the loop, so the null test below decides for the whole element: with no
        // collection, every MacroGroup child is skipped unread.
        MacroGroupCollection macroGroups = o.MacroGroups;
        // Each slot marks an attribute or child already taken; a branch guarded by a set slot no
        // longer matches, so a duplicate falls through to UnknownNode and the first occurrence
        // wins. Slots 3 and 4 are the attributes, slot 2 the MenuRoot child.
        bool[] paramsRead = new bool[5];
        // Walks the attributes in document order; each recognized one must also be in the
        // namespace held by id54_Item.
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[3] && (object)Reader.LocalName == (object)id75_Name &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                // Name also serves as the default DisplayName. A DisplayName attribute overrides
                // it, whichever order the two attributes come in, because Name writes
                // DisplayName only if none has been read yet.
                o.Name = Reader.Value;
                if (!paramsRead[4])
                    o.DisplayName = Reader.Value;
                paramsRead[3] = true;
            }
            else if (!paramsRead[4] && (object)Reader.LocalName == (object) id_DisplayName)
            {
                o.DisplayName = Reader.Value;
                paramsRead[4] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        // On an attribute node IsEmptyElement is false, so the reader has to go back to the
        // element before a self-closing tag can be detected.
        Reader.MoveToElement();
        // A self-closing element has no content and no end tag, so Skip consumes it;
        // ReadStartElement and ReadEndElement must not run in this case.
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        // Loops until this element's end tag. Every branch consumes the node it is on (UnknownNode
        // skips it), and the MoveToContent at the end of each pass steps over whitespace and
        // comments, so each pass starts on an element, text or the end tag.
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if ((object)Reader.LocalName == (object)id40_MacroGroup) {
                    if ((macroGroups == null)) {
                        Reader.Skip();
                    }
                    else {
                        // MacroGroup children are unbounded and are appended in document order;
                        // checkType true means an xsi:type on a child is checked as well.
                        macroGroups.Add(Read24_MacroGroup(false, true));
                    }
                }
                else if ((!paramsRead[2] && (object)Reader.LocalName == (object) id37_MenuRoot))
                {
                    // Only the first MenuRoot is read, and its sections are stored on this same
                    // group; a second MenuRoot reaches UnknownNode.
                    Read29_MenuRoot(o, false, true);
                    paramsRead[2] = true;
                }
                else {
                    UnknownNode(o);
                }
            }
            else {
                // Text directly inside the group, as opposed to inside a child element, is
                // reported as unknown.
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        // Consumes the group's end tag, leaving Reader on whatever follows the element for the
        // caller.
        ReadEndElement();
    }
    
    /// <summary>
    /// Creates a MacroGroup from its Name and Citizen attributes and its MenuMacro children. A
    /// MenuMacro is kept only if it reports IsCompatible and holds at least one Macro: one whose
    /// two Macro children were both dropped as incompatible ends with Count 0 and is discarded here
    /// too. An empty element yields a group with attributes set and an empty collection.
    /// </summary>
    private MacroGroup Read24_MacroGroup(bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id40_MacroGroup))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        MacroGroup o = new MacroGroup();
        // Creates the collection only when the constructor left it null, so one already set up by
        // MacroGroup is reused.
        if ((o.MenuMacros == null)) {
            o.MenuMacros = new MenuMacroCollection();
        }
        MenuMacroCollection menuMacros = o.MenuMacros;
        // Slot 2 marks Name and slot 3 Citizen; a repeated attribute goes to UnknownNode.
        bool[] paramsRead = new bool[5];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[2] && (object)Reader.LocalName == (object)id75_Name &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                    o.Name = Reader.Value;
                    paramsRead[2] = true;
            }
            else if (!paramsRead[3] && (object)Reader.LocalName == (object)id104_Citizen && (object)Reader.NamespaceURI == (object)id54_Item)
            {
                o.Citizen = Reader.Value;
                paramsRead[3] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return o;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if ((object)Reader.LocalName == (object)id39_MenuMacro) {
                    if ((menuMacros == null)) {
                        Reader.Skip();
                        }
                    else {
                        // The child is always read in full before the filter, so Reader is past
                        // the element whether or not it is kept.
                        MenuMacro menuMacro = Read25_MenuMacro(false, true);
                        if(menuMacro.IsCompatible && menuMacro.Macros.Count > 0 )
                            menuMacros.Add(menuMacro);
                    }
                }
                else {
                    UnknownNode(o);
                }
            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return o;
    }
    
    /// <summary>
    /// Builds a MenuMacro from its UID attribute and its children. A Revision child fills
    /// SerializedRevision or CompatibilityRevision depending on the file version, ModifiedRev
    /// always fills SerializedRevision, and Macro children are appended only when IsCompatible is
    /// true. An empty element yields a macro with only ElementID set and an empty Macros
    /// collection.
    /// </summary>
    private MenuMacro Read25_MenuMacro(bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id39_MenuMacro))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        MenuMacro o = new MenuMacro();
        if ((o.Macros == null)) {
            o.Macros = new MacroCollection();
        }
        MacroCollection macros = o.Macros;
        // Slot 2 marks the UID attribute and slot 0 the Revision child; ModifiedRev and Macro have
        // no slot and may repeat.
        bool[] paramsRead = new bool[3];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[2] && (object)Reader.LocalName == (object)id71_UID &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                o.ElementID = Reader.Value;
                paramsRead[2] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return o;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if (!paramsRead[0] && (object)Reader.LocalName == (object)id3_Revision) {
                    // Files older than PostRioFileVer treat their Revision element as the
                    // serialized revision; newer files treat it as the compatibility revision and
                    // take SerializedRevision only from ModifiedRev.
                    if (CUIParser.currentFileVersion < PostRioFileVer) {
                        o.SerializedRevision = Read3_Revision(false, true);
                        paramsRead[0] = true;
                    } else {
                        o.CompatibilityRevision = Read3_Revision(false, true);
                        paramsRead[0] = true;
                    }        

                }
                else if ((object)Reader.LocalName == (object)id3_ModifiedRev) {
                    // ModifiedRev has no flag, so each occurrence overwrites SerializedRevision
                    // and the last wins; in an older file a ModifiedRev placed before Revision is
                    // overwritten when the Revision is read.
                    o.SerializedRevision = Read3_Revision(false, true);
                }
                else if ((object)Reader.LocalName == (object)id38_Macro) {
                    if ((macros == null)) {
                        Reader.Skip();
                        }
                    else {
                        // Incompatible macros are parsed and then dropped, which keeps the reader
                        // in step with the document.
                        Macro macro = Read26_Macro(false, true);
                        if(macro.IsCompatible)
                            macros.Add(macro);
                    }
                }
                else {
                    UnknownNode(o);
                }
            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return o;
    }
    
    /// <summary>
    /// Creates a Macro from its type attribute and its children. Single-valued children are taken
    /// on their first occurrence only, while Tags and ModifiedRev may repeat. An unrecognized type
    /// value throws from Read28_MacroType and aborts the whole read rather than defaulting.
    /// </summary>
    private Macro Read26_Macro(bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id38_Macro))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        Macro o = new Macro();
        // Slot 8 marks the type attribute; slots 0 to 7 mark Revision, Name, Command, HelpString,
        // SmallImage, LargeImage, ToolTip and CLI command in that order.
        bool[] paramsRead = new bool[9];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[8] && (object)Reader.LocalName == (object)id105_type &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                o.type = Read28_MacroType(Reader.Value);
                paramsRead[8] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return o;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {

            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if (!paramsRead[0] && (object)Reader.LocalName == (object)id3_Revision) {
                    if (CUIParser.currentFileVersion < PostRioFileVer) {
                        // For older files the compatibility revision is built from the fixed
                        // values 16 and 2 plus the user version from o.Revision. That property is
                        // read only after SerializedRevision has been assigned on the line above,
                        // so the two lines run in that order.
                        o.SerializedRevision = Read3_Revision(false, true);
                        o.CompatibilityRevision = new Revision(16, 2, o.Revision.UserVersion);
                        paramsRead[0] = true;
                    } else {
                        // Newer files carry an explicit compatibility revision in this element.
                        o.CompatibilityRevision = Read3_Revision(false, true);
                        paramsRead[0] = true;
                    }        
                }
                else if ((object)Reader.LocalName == (object)id3_ModifiedRev) {
                    o.SerializedRevision = Read3_Revision(false, true);
                }
                else if ((object)Reader.LocalName == (object)id_Tags) {
                    
                    // Tags may repeat and each one's text is appended. ReadElementString consumes
                    // the whole element and throws if the element holds child elements instead of
                    // text.
                    o.Tags.Add( Reader.ReadElementString());
                }
                else if ((!paramsRead[1] && (object)Reader.LocalName == (object) id75_Name))
                {
                    // Name, HelpString and the CLI command text go through Read11_XlateString into
                    // the Serialized properties, not into the plain ones.
                    o.SerializedName = Read11_XlateString(false, true);
                    paramsRead[1] = true;
                }
                else if ((!paramsRead[2] && (object)Reader.LocalName == (object) id106_Command))
                {
                    // Command, like Tags, is taken as raw element text, with no translation step.
                    o.Command = Reader.ReadElementString();
                    paramsRead[2] = true;
                }
                else if ((!paramsRead[3] && (object)Reader.LocalName == (object) id107_HelpString))
                {
                    o.SerializedHelpString = Read11_XlateString(false, true);
                    paramsRead[3] = true;
                }
                else if ((!paramsRead[4] && (object)Reader.LocalName == (object) id108_SmallImage))
                {
                    // ReadImage returns only the image element's Name attribute, so SmallImage and
                    // LargeImage hold a name string or null.
                    o.SmallImage = ReadImage(false, true);
                    paramsRead[4] = true;
                }
                else if ((!paramsRead[5] && (object)Reader.LocalName == (object) id109_LargeImage))
                {
                    o.LargeImage = ReadImage(false, true);
                    paramsRead[5] = true;
                }
                else if ((!paramsRead[6] && (object)Reader.LocalName == (object) id_ToolTip)) {
                    // The ToolTip is constructed with this macro as its argument before any
                    // content is read; Read_ToolTip then fills that instance in place.
                    o.ToolTip = new ToolTip(o);
                    Read_ToolTip(o.ToolTip, false, true);
                    paramsRead[6] = true;
                }
                else if ((!paramsRead[7] && (object)Reader.LocalName == (object) id_TTCLICommand))
                {
                    o.SerializedCLICommand = Read11_XlateString(false, true);
                    paramsRead[7] = true;
                }
                else {
                    UnknownNode(o);
                }
            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return o;
    }
    
    /// <summary>
    /// Reduces an image element to its Name attribute; an element without one gives null. No object
    /// is built, so the name string itself serves as the context passed to UnknownNode, and any
    /// child content is reported and skipped.
    /// </summary>
    private string ReadImage(bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id61_Image))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        string resultName = null;
        // Only slot 3, for the Name attribute, is used.
        bool[] paramsRead = new bool[4];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[3] && (object)Reader.LocalName == (object)id75_Name &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                resultName = Reader.Value;
                paramsRead[3] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(resultName);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return resultName;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                UnknownNode(resultName);
            }
            else {
                UnknownNode(resultName);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return resultName;
    }
    
    /// <summary>
    /// Fills a caller-created ToolTip from four attributes and two kinds of child element, and
    /// returns that same instance, or null when isNullable is set and the element is nil.
    /// EnableHelp is parsed with XmlConvert.ToBoolean, which accepts true, false, 1 and 0 and
    /// throws FormatException on anything else. Slots 2 to 5 mark the attributes and slot 1 the
    /// extended content.
    /// </summary>
    private ToolTip Read_ToolTip(ToolTip o, bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id_ToolTip))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        bool[] paramsRead = new bool[6];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[2] && (object)Reader.LocalName == (object)id_TTCommandName &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                o.CommandName = Reader.Value;
                paramsRead[2] = true;
            }
            else if (!paramsRead[3] && (object)Reader.LocalName == (object)id_TTEnableHelp && (object)Reader.NamespaceURI == (object)id54_Item)
            {
                o.EnableHelp = System.Xml.XmlConvert.ToBoolean(Reader.Value);
                paramsRead[3] = true;
            }
            else if (!paramsRead[4] && (object)Reader.LocalName == (object)id_TTHelpSource && (object)Reader.NamespaceURI == (object)id54_Item)
            {
                o.HelpSource = Reader.Value;
                paramsRead[4] = true;
            }
            else if (!paramsRead[5] && (object)Reader.LocalName == (object)id_TTHelpTopic &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                o.HelpTopic = Reader.Value;
                paramsRead[5] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return o;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
              

            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if ((!paramsRead[0] && (object)Reader.LocalName == (object) id_TTBasicContent))
                {
                    o.SerializedBasicContent = Read11_XlateString(false, true);
                    
                }
                else if ((!paramsRead[1] && (object)Reader.LocalName == (object) id_TTExtendedContent))
                {
                    // Only the first ExtendedContent child is read; a second fails its flag test
                    // and goes to UnknownNode.
                    o.ExtendedContent = Read_TTExtendedContent(false, true);
                    paramsRead[1] = true;
                }
                else {
                    UnknownNode(o);
                }
            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return o;
    }
    
    /// <summary>
    /// Builds a ToolTipContent purely from its UriSource and SourceKey attributes; it has no
    /// recognized children, so any content is reported as unknown and skipped.
    /// </summary>
    private ToolTipContent Read_TTExtendedContent(bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id_TTExtendedContent))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        ToolTipContent o = new ToolTipContent();
        bool[] paramsRead = new bool[6];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[2] && (object)Reader.LocalName == (object)id_TTUriSource &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                o.UriSource = Reader.Value;
                paramsRead[2] = true;
            }
            else if (!paramsRead[3] && (object)Reader.LocalName == (object)id_TTSourceKey && (object)Reader.NamespaceURI == (object)id54_Item)
            {
                o.SourceKey = Reader.Value;
                paramsRead[3] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return o;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                UnknownNode(o);
            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return o;
    }
    
    /// <summary>
    /// Exact, case-sensitive match of the macro type attribute. Unlike the toggle readers, unknown
    /// text throws through CreateUnknownConstantException: "Draw" yields MacroType.Draw, while
    /// "draw" fails the whole read.
    /// </summary>
    private MacroType Read28_MacroType(string s) {
        switch (s) {
        case @"Any":
            return MacroType.Any;
        case @"File":
            return MacroType.File;
        case @"Edit":
            return MacroType.Edit;
        case @"View":
            return MacroType.View;
        case @"Insert":
            return MacroType.Insert;
        case @"Format":
            return MacroType.Format;
        case @"Tools":
            return MacroType.Tools;
        case @"Draw":
            return MacroType.Draw;
        case @"Dimension":
            return MacroType.Dimension;
        case @"Modify":
            return MacroType.Modify;
        case @"Window":
            return MacroType.Window;
        case @"Help":
            return MacroType.Help;
        case @"Overrides":
            return MacroType.Overrides;
        case @"Legacy":
            return MacroType.Legacy;
        }
        throw CreateUnknownConstantException(s, typeof(MacroType));
    }
    
    /// <summary>
    /// Reads the MenuRoot container. It has no object of its own, so every section lands on the
    /// owning MenuGroup. Each child node is handed to Read_MenuRoot_RootElements. The flag array is
    /// created here and shared with every call, so a section limited to one occurrence stays
    /// limited over the whole element.
    /// </summary>
    private void Read29_MenuRoot(MenuGroup menuGroup, bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id37_MenuRoot))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        // Sized for both loops: slot 17 belongs to the Name attribute, and slots 1 to 16, 18 and
        // 19 belong to the sections.
        bool[] paramsRead = new bool[20];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[17] && (object)Reader.LocalName == (object)id75_Name &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                    paramsRead[17] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(menuGroup);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            // Consumes exactly one node per call; without that, this loop would not advance.
            Read_MenuRoot_RootElements(menuGroup, isNullable, checkType, ref paramsRead);
            Reader.MoveToContent();
        }
        ReadEndElement();
    }
    
    /// <summary>
    /// Routes one MenuRoot child to the reader for its section, parsing it straight into the
    /// matching collection of the group. Flagged sections are accepted once, and a repeat is
    /// reported as unknown; LSPFile and ContextPopMenuRoot carry no flag and may repeat. The
    /// isNullable and checkType arguments are not passed on: each section reader is called with
    /// false and true.
    /// </summary>
    private void Read_MenuRoot_RootElements(MenuGroup menuGroup, bool isNullable, bool checkType, ref bool[] paramsRead) {
        MenuGroup o = menuGroup;
        if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
            if ((!paramsRead[1] && (object)Reader.LocalName == (object) id36_AcceleratorRoot))
            {
                // Each section reader receives the group's existing collection and adds to it;
                // none is replaced.
                Read30_AcceleratorRoot(false, true, o.Accelerators);
                paramsRead[1] = true;
            }
            else if ((!paramsRead[2] && (object)Reader.LocalName == (object) id31_OverrideRoot))
            {
                Read37_OverrideRoot(false, true, o.TemporaryOverrides);
                paramsRead[2] = true;
            }
            else if ((!paramsRead[3] && (object)Reader.LocalName == (object) id111_MouseButtonRoot))
            {
                Read41_ButtonRoot(false, true, CuiSerializationReader.ButtonType.MouseButton, o.MouseButtons);
                paramsRead[3] = true;
            }
            else if ((!paramsRead[4] && (object)Reader.LocalName == (object) id112_DigitizerButtonRoot))
            {
                Read41_ButtonRoot(false, true, CuiSerializationReader.ButtonType.DigitizerButton, o.DigitizerButtons);
                paramsRead[4] = true;
            }
            else if ((!paramsRead[5] && (object)Reader.LocalName == (object) id24_PopMenuRoot))
            {
                Read44_PopMenuRoot(false, true, o.PopMenus);
                paramsRead[5] = true;
            }
            else if ((object)Reader.LocalName == (object) id_ContextPopMenuRoot)
            {
                Read44_PopMenuRoot(false, true, o.PopMenus);
                // no flag here: one root and one context menus section can be merged
            }
            else if ((!paramsRead[6] && (object)Reader.LocalName == (object) id20_ToolbarRoot))
            {
                Read48_ToolbarRoot(false, true, o.Toolbars);
                paramsRead[6] = true;
            }
            else if ((!paramsRead[7] && (object)Reader.LocalName == (object) id15_ScreenMenuRoot))
            {
                Read55_ScreenMenuRoot(false, true, o.ScreenMenus);
                paramsRead[7] = true;
            }
            else if ((!paramsRead[8] && (object)Reader.LocalName == (object) id12_ImageMenuRoot))
            {
                Read58_ImageMenuRoot(false, true, o.ImageMenus);
                paramsRead[8] = true;
            }
            else if ((!paramsRead[9] && (object)Reader.LocalName == (object) id9_TabletMenuRoot))
            {
                Read61_TabletMenuRoot(false, true, o.TabletMenus);
                paramsRead[9] = true;
            }
            else if ((object)Reader.LocalName == (object) id113_LSPFile)
            {
                // Each LSPFile element appends its text; an LSPFiles section below feeds the same
                // LspFiles collection, so both forms can be mixed in one file.
                o.LspFiles.Add(Reader.ReadElementString());
            }
            else if (!paramsRead[10] && (object)Reader.LocalName == (object) id_DoubleClickRoot)
            {
                Read_DoubleClickRoot(false, true, o.DoubleClickActions);
                paramsRead[10] = true;
            }
            else if (!paramsRead[11] && (object)Reader.LocalName == (object) id_ToolPanelRoot)
            {
                Read_ToolPanelRoot(false, true, o.ToolPanels);
                paramsRead[11] = true;
            }
            else if (!paramsRead[12] && (object)Reader.LocalName == (object) id143_PanelSetRoot)
            {
                Read_PanelSetRoot(false, true, o.PanelSets);
                paramsRead[12] = true;
            }
            else if (!paramsRead[13] && (object)Reader.LocalName == (object) id_QuickPropertiesRoot)
            {
                // Quick properties and rollover tooltips share one reader and differ only in the
                // target collection and flag.
                Read_QuickPropertiesRoot(false, true, o.QuickPropertiesObjectTypes);
                paramsRead[13] = true;
            }
            else if (!paramsRead[14] && (object)Reader.LocalName == (object) id_RolloverTooltipRoot)
            {
                Read_QuickPropertiesRoot(false, true, o.RolloverTooltipObjectTypes);
                paramsRead[14] = true;
            }
            else if (!paramsRead[16] && (object)Reader.LocalName == (object) id_RibbonRoot)
            {
                // RibbonRoot and the legacy Ribbon element have separate flags and both write into
                // o.RibbonRoot, so a file containing both is read through each reader in document
                // order.
                Read_RibbonRoot(false, true, o.RibbonRoot);
                paramsRead[16] = true;
            }
            else if (!paramsRead[15] && (object)Reader.LocalName == (object) id_Ribbon)
            {
                Read_LegacyRibbon(false, true, o.RibbonRoot);
                paramsRead[15] = true;
            }
            else if (!paramsRead[18] && (object)Reader.LocalName == (object) id_QuickAccessToolbarRoot)
            {
                // This reader is given the whole group rather than one of its collections.
                Read_QuickAccessToolbarRoot(false, true, menuGroup);
                paramsRead[18] = true;
            }
            else if ((!paramsRead[19] && (object)Reader.LocalName == (object) id_LSPFiles))
            {
                Read_LSPFiles(false, true, o.LspFiles);
                paramsRead[19] = true;
            }
            else {
                UnknownNode(o);
            }
        }
        else {
            UnknownNode(o);
        }
    }
    
    /// <summary>
    /// Reads the AcceleratorRoot section into the supplied collection. Only xmlns attributes are
    /// allowed; any other attribute is reported as unknown. MenuAccelerator children are added only
    /// when IsCompatible is true, and a null collection makes each one be skipped unread.
    /// </summary>
    private void Read30_AcceleratorRoot(bool isNullable, bool checkType, AcceleratorCollection accelerators) {
        if ((isNullable && ReadNull())) return;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id36_AcceleratorRoot))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        while (Reader.MoveToNextAttribute()) {
            if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(accelerators);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if ((object)Reader.LocalName == (object)id35_MenuAccelerator) {
                    if ((accelerators == null)) {
                        Reader.Skip();
                    }
                    else {
                        // Every accelerator is parsed in full before the compatibility test,
                        // keeping Reader in step with the document.
                        MenuAccelerator accelerator = Read31_MenuAccelerator(false, true);
                        if (accelerator.IsCompatible)
                            accelerators.Add(accelerator);
                    }
                }
                else {
                    UnknownNode(accelerators);
                }
            }
            else {
                UnknownNode(accelerators);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
    }
    
    /// <summary>
    /// Creates a MenuAccelerator from its UID attribute, its revisions and one Accelerator child,
    /// which Read32_Accelerator writes into this same object. Revision handling follows the same
    /// file-version rule as Read25_MenuMacro. Slot 0 marks Revision, slot 1 Accelerator and slot 2
    /// UID.
    /// </summary>
    private MenuAccelerator Read31_MenuAccelerator(bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id35_MenuAccelerator))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        MenuAccelerator o = new MenuAccelerator();
        bool[] paramsRead = new bool[3];
        while (Reader.MoveToNextAttribute()) {
            if (!paramsRead[2] && (object)Reader.LocalName == (object)id71_UID &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                    o.ElementID = Reader.Value;
                    paramsRead[2] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return o;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if (!paramsRead[0] && (object)Reader.LocalName == (object)id3_Revision) {
                    if (CUIParser.currentFileVersion < PostRioFileVer) {
                        o.SerializedRevision = Read3_Revision(false, true);
                        paramsRead[0] = true;
                    } else {
                        o.CompatibilityRevision = Read3_Revision(false, true);
                        paramsRead[0] = true;
                    }        

                }
                else if ((object)Reader.LocalName == (object)id3_ModifiedRev) {
                    // Unflagged, so the last ModifiedRev wins; an Accelerator child read later can
                    // still replace SerializedRevision.
                    o.SerializedRevision = Read3_Revision(false, true);
                }
                else if ((!paramsRead[1] && (object)Reader.LocalName == (object) id34_Accelerator))
                {
                    Read32_Accelerator(o, false, true);
                    paramsRead[1] = true;
                }
                else {
                    UnknownNode(o);
                }
            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return o;
    }
    
    /// <summary>
    /// Reads an Accelerator element into the enclosing MenuAccelerator instead of a new object. Its
    /// own Revision and ModifiedRev children set the same properties as the parent's, and it keeps
    /// its own flags, so values read here replace any the parent read earlier. The key combo and
    /// the MenuItem macro id are taken once each, and no attributes beyond xmlns are allowed.
    /// </summary>
    private void Read32_Accelerator(MenuAccelerator o, bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id34_Accelerator))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        bool[] paramsRead = new bool[4];
        while (Reader.MoveToNextAttribute()) {
            if (!IsXmlnsAttribute(Reader.Name)) {
                UnknownNode(o);
            }
        }
        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                if (!paramsRead[0] && (object)Reader.LocalName == (object)id3_Revision) {
                    if (CUIParser.currentFileVersion < PostRioFileVer) {
                        o.SerializedRevision = Read3_Revision(false, true);
                        paramsRead[0] = true;
                    } else {
                        o.CompatibilityRevision = Read3_Revision(false, true);
                        paramsRead[0] = true;
                    }        
                }
                else if ((object)Reader.LocalName == (object)id3_ModifiedRev) {
                    o.SerializedRevision = Read3_Revision(false, true);
                }
                else if ((!paramsRead[1] && (object)Reader.LocalName == (object) id114_KeyCombo))
                {
                    // Replaces KeyCombo with a new object built from the KeyCombo element's
                    // attributes.
                    o.KeyCombo = Read33_AccelKeyCombo(false, true);
                    paramsRead[1] = true;
                }
                else if ((!paramsRead[2] && (object)Reader.LocalName == (object) id33_MenuItem))
                {
                    // The MenuItem child contributes only the macro ID returned by ReadMacroID.
                    o.MacroID = ReadMacroID(false, true);
                    paramsRead[2] = true;
                }
                else {
                    UnknownNode(o);
                }
            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
    }
    
    /// <summary>
    /// Builds an AcceleratorKeyCombo from attributes only. The values are gathered into locals
    /// first because the constructor takes them, so the object exists only after the attribute
    /// loop. Missing attributes leave NONE and nulls: accKeys="SHIFT+CTRL" with AccelChar="S" gives
    /// AcceleratorKeyCombo(SHIFTCTRL, "S", null).
    /// </summary>
    private AcceleratorKeyCombo Read33_AccelKeyCombo(bool isNullable, bool checkType) {
        if ((isNullable && ReadNull())) return null;
        System.Xml.XmlQualifiedName xsiType;
        if (checkType) {
            xsiType = GetXsiType();
            if (((xsiType != null) 
                        && (!((object)xsiType.Name == (object)(id60_AccelKeyCombo))))) {
                throw CreateUnknownTypeException(xsiType);
            }
        }
        bool[] paramsRead = new bool[4];
        AcceleratorKey _accKeys = AcceleratorKey.NONE;
        string _AccelChar = null;
        string _VirtualChar = null;

        while (Reader.MoveToNextAttribute()) {
            bool param3Read = false;
            if (!paramsRead[0] && (object)Reader.LocalName == (object)id115_accKeys &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                // Read34_AccelKeys throws on any unlisted modifier text, which ends the read.
                _accKeys = Read34_AccelKeys(Reader.Value);
                paramsRead[0] = true;
            }
            else if (!paramsRead[1] && (object)Reader.LocalName == (object)id116_AccelChar && (object)Reader.NamespaceURI == (object)id54_Item)
            {
                _AccelChar = Reader.Value;
                paramsRead[1] = true;
            }
            else if (!paramsRead[2] && (object)Reader.LocalName == (object)id117_VirtualChar && (object)Reader.NamespaceURI == (object)id54_Item)
            {
                _VirtualChar = Reader.Value;
                paramsRead[2] = true;
            }
            else if (!paramsRead[3] && (object)Reader.LocalName == (object)id118_bUseVirtual &&
                (object)Reader.NamespaceURI == (object)id54_Item) {
                // XmlConvert.ToBoolean throws FormatException for any text other than true, false,
                // 1 or 0, so a malformed bUseVirtual value aborts the read.
                param3Read = System.Xml.XmlConvert.ToBoolean(Reader.Value);
                paramsRead[3] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name)) {
                // No combo object exists yet, so unknown attributes are reported with null as
                // context.
                UnknownNode(null);
            }
        }

        // Constructed before the content check so that the empty-element path below can return it
        // directly.
        AcceleratorKeyCombo o = new AcceleratorKeyCombo(_accKeys, _AccelChar, _VirtualChar);

        Reader.MoveToElement();
        if (Reader.IsEmptyElement) {
            Reader.Skip();
            return o;
        }
        Reader.ReadStartElement();
        Reader.MoveToContent();
        // A key combo defines no child elements, so any content is reported as unknown and
        // skipped.
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement) {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element) {
                UnknownNode(o);

            }
            else {
                UnknownNode(o);
            }
            Reader.MoveToContent();
        }
        ReadEndElement();
        return o;
    }
    
    /// <summary>
    /// Modifier text must match exactly, upper-case and joined with + in the order SHIFT, CTRL,
    /// ALT. "SHIFT+CTRL" maps to SHIFTCTRL, while "CTRL+SHIFT" or "shift" throws through
    /// CreateUnknownConstantException.
    /// </summary>
    private AcceleratorKey Read34_AccelKeys(string s) {
        switch (s) {
        case @"NONE":
            return AcceleratorKey.NONE;
        case @"SHIFT":
            return AcceleratorKey.SHIFT;
        case @"CTRL":
            return AcceleratorKey.CTRL;
        case @"ALT":
            return AcceleratorKey.ALT;
        case @"SHIFT+CTRL":
            return AcceleratorKey.SHIFTCTRL;
        case @"SHIFT+ALT":
            return AcceleratorKey.SHIFTALT;
        case @"CTRL+ALT":
            return AcceleratorKey.CTRLALT;
        case @"SHIFT+CTRL+ALT":
            return AcceleratorKey.SHIFTCTRLALT;
        }
        throw CreateUnknownConstantException(s, typeof(AcceleratorKey));
    }
   
    }
}
