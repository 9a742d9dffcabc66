/*
 * Turns parts of a customization XML document into objects. It reads tablet menu items, fills a
 * double-click collection with double-click actions, and loads the element and attribute names
 * that every Read method compares against. Each Read method follows the same pattern: an optional
 * nil check, an optional xsi:type check, a pass over the attributes, a shortcut for an empty
 * element, then a loop over the child elements ending with ReadEndElement. Names are compared by
 * object reference against fields that InitIDs fills from Reader.NameTable, so InitIDs must have
 * run before any Read method is called. Where a Revision element is stored depends on the shared
 * CUIParser.currentFileVersion compared with PostRioFileVer.
 */
using System;
#pragma warning disable 1591

namespace Autodesk.AutoCAD.Customization
{
	// CuiSerializationReader
    using System.Xml.Serialization;

    internal partial class CuiSerializationReader : System.Xml.Serialization.XmlSerializationReader
    {
    /// <summary>
    /// Reads one TabletMenuItem element and returns it, or null when isNullable is set and the
    /// element is nil. It sets ElementID from the UID attribute, and from the child elements it
    /// sets a revision and MacroID. Any other attribute or child goes to UnknownNode instead of
    /// failing the read.
    /// </summary>
    private TabletMenuItem Read63_TabletMenuItem(bool isNullable, bool checkType)
    {

        // ReadNull is only consulted when isNullable is true, so with isNullable false a
        // nil-marked element is still read as an ordinary TabletMenuItem.
        if (isNullable && ReadNull()) return null;
        // Without checkType no xsi:type is looked at. With it, a missing type attribute is
        // accepted, and only a type naming something other than TabletMenuItem throws.
        System.Xml.XmlQualifiedName xsiType = checkType ? GetXsiType() : null;
        if (xsiType != null && (object)xsiType.Name != (object)id7_TabletMenuItem)
            throw CreateUnknownTypeException(xsiType);

        // The object is created before the attributes are read, so an element with no attributes
        // or children still yields a non-null item with default fields.
        TabletMenuItem o = new TabletMenuItem();
        // Each slot records whether a field has already been filled: slot 0 is the revision, slot
        // 1 the MenuItem macro and slot 3 the UID attribute. A second occurrence fails its first
        // test and falls through to the later branches.
        bool[] paramsRead = new bool[4];

        // MoveToNextAttribute moves the reader onto each attribute in turn and returns false after
        // the last one. The element itself is reached again at the MoveToElement call below.
        while (Reader.MoveToNextAttribute())
        {
            // The reference comparisons work because names read by XmlReader are atomized in its
            // NameTable, and InitIDs stored the same instances. The UID attribute must also have
            // the namespace held in id54_Item to match.
            if (!paramsRead[3] && ((object)Reader.LocalName == (object)id71_UID) && ((object)Reader.NamespaceURI == (object)id54_Item))
            {
                o.ElementID = Reader.Value;
                paramsRead[3] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name))
            {
                // A namespace declaration is skipped without notice. Any other attribute,
                // including a second UID, is reported through UnknownNode with the item as its
                // context.
                UnknownNode(o);
            }
        }

        // Moves the reader back from the last attribute to the element. IsEmptyElement and
        // ReadStartElement below need this to act on the element rather than on an attribute.
        Reader.MoveToElement();

        // A self-closing element has no end tag, so it must not go through ReadStartElement and
        // ReadEndElement. Skip moves past it, and the item comes back with only its attribute
        // values set.
        if (Reader.IsEmptyElement)
        {
            Reader.Skip();
            return o;
        }

        // Consumes the start tag. MoveToContent then skips whitespace, comments and processing
        // instructions so the loop starts on a real content node.
        Reader.ReadStartElement();
        Reader.MoveToContent();

        // Ends on this element's closing tag. Each pass must advance the reader, through a Read
        // call or UnknownNode; otherwise MoveToContent would stay on the same node.
        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
        {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element)
            {
                // The order of the checks matters: the first Revision element is claimed here, and
                // only ModifiedRev and MenuItem are tested after it.
                if (!paramsRead[0] && ((object)Reader.LocalName == (object)id3_Revision))
                {
                    // In Pre2006 schema the Revision element maps to the SerializedRevision field while
                    // in Post2006 schema the Revision element maps to the CompatibilityRevision field
                    if (CUIParser.currentFileVersion < PostRioFileVer)
                    {
                        // In a file older than PostRioFileVer, Revision and ModifiedRev both write
                        // SerializedRevision, and ModifiedRev sets no flag. Whichever comes last
                        // therefore wins: Revision followed by ModifiedRev keeps the ModifiedRev
                        // value.
                        o.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
                        paramsRead[0] = true;
                    }
                    else
                    {
                        // The flag is set in both branches, so a second Revision element in the
                        // same item is never read as a revision and goes to UnknownNode.
                        o.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
                        paramsRead[0] = true;
                    }

                }
                else if ((object)Reader.LocalName == (object)id3_ModifiedRev)
                    o.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
                else if (!paramsRead[1] && ((object)Reader.LocalName == (object)id33_MenuItem))
                {
                    // The MenuItem child is read by ReadMacroID into MacroID. Only the first one
                    // counts; any later MenuItem child is treated as unknown.
                    o.MacroID = ReadMacroID(isNullable: false, checkType: true);
                    paramsRead[1] = true;
                }
                else
                    UnknownNode(o);
            }
            else
                UnknownNode(o);
            // Skips non-content nodes after each child so the while test sees either the next
            // element, text or the closing tag.
            Reader.MoveToContent();
        }
        // Consumes the closing tag, leaving the reader on the node after this element for the
        // caller.
        ReadEndElement();
        return o;
    }

    /// <summary>
    /// No callbacks are registered, so every type is read through the explicit Read methods in this
    /// class.
    /// </summary>
    protected override void InitCallbacks()
    {
    }

    /// <summary>
    /// Fills the caller's DoubleClickCollection in place instead of returning a new object, so the
    /// caller owns the collection and sees the added actions. The DoubleClickRoot element takes no
    /// attributes of its own.
    /// </summary>
    private void Read_DoubleClickRoot(bool isNullable, bool checkType, DoubleClickCollection o)
    {
       // For a nil element the collection is left untouched and the element is not consumed here.
       if (isNullable && ReadNull()) return;
        // Same type check as in the other Read methods, written as a block. A missing xsi:type
        // passes, and a type naming anything other than DoubleClickRoot throws.
        if (checkType)
        {
            System.Xml.XmlQualifiedName xsiType = GetXsiType();
            if (xsiType != null && (object)xsiType.Name != (object)id_DoubleClickRoot)
                throw CreateUnknownTypeException(xsiType);
        }

        while (Reader.MoveToNextAttribute()) if (!IsXmlnsAttribute(Reader.Name)) UnknownNode(o);

        // Returns the reader to the element after the attribute scan, in which every non-namespace
        // attribute went to UnknownNode.
        Reader.MoveToElement();

        // An empty root adds nothing to the collection, and Skip moves the reader past it.
        if (Reader.IsEmptyElement)
        {
            Reader.Skip();
            return ;
        }

        // Enters the root element's content and lines the reader up on its first child.
        Reader.ReadStartElement();
        Reader.MoveToContent();

        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
        {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element)
            {
                // Only DoubleClickAction children are recognized. Any other element or text node
                // goes to UnknownNode.
                if ((object)Reader.LocalName == (object)id_DoubleClickAction)
                {
                    // With no collection to fill, each action element is skipped whole, children
                    // included, so the reader stays in step without building objects.
                    if (o == null)
                    {
                        Reader.Skip();
                    }
                    else
                    {
                        // The action is always read in full, which consumes its XML, before
                        // compatibility is decided.
                        DoubleClickAction doubleClickActionTmp = Read_DoubleClickAction(isNullable: false, checkType: true);
                        // An action whose IsCompatible is false is dropped after reading. For
                        // example, a root with three actions where one is incompatible adds two
                        // items to the collection.
                        if (doubleClickActionTmp.IsCompatible)
                            o.Add(doubleClickActionTmp);
                    }
                }
                else
                    UnknownNode(o);
            }
            else
                UnknownNode(o);
            // Moves past whitespace or comments between action elements before the loop tests for
            // the root's end tag.
            Reader.MoveToContent();
        }
        // Consumes the DoubleClickRoot end tag. The method returns nothing because its result is
        // already in the collection.
        ReadEndElement();
    }

    /// <summary>
    /// Builds one DoubleClickAction from its element. DxfName and ElementID come from attributes, a
    /// revision, name and description come from children, and a MenuItem child becomes a
    /// DoubleClickCmd.
    /// </summary>
    private DoubleClickAction Read_DoubleClickAction(bool isNullable, bool checkType)
    {
        // Returns null only for a nil element when nulls are allowed. Read_DoubleClickRoot passes
        // isNullable false, so it always gets an object back.
        if (isNullable && ReadNull()) return null;
        System.Xml.XmlQualifiedName xsiType = checkType ? GetXsiType() : null;
        if (xsiType != null && (object)xsiType.Name != (object)id_DoubleClickAction)
            throw CreateUnknownTypeException(xsiType);

        // Created before any attribute is read, so an empty or attribute-only element still yields
        // an action with default fields.
        DoubleClickAction o = new DoubleClickAction();
        // Slots 0 to 3 guard the Revision, Name, Description and MenuItem children, and slots 4
        // and 5 guard the DxfName and UID attributes. Each slot lets only the first occurrence of
        // its item be stored.
        bool[] paramsRead = new bool[6];

        // Both recognized attributes must carry the namespace held in id54_Item. The same local
        // name in another namespace is reported as unknown.
        while (Reader.MoveToNextAttribute())
        {
            // Attributes may come in any order. The first DxfName attribute sets DxfName, and a
            // repeated DxfName is reported as unknown.
            if (!paramsRead[4] && ((object)Reader.LocalName == (object)id_DxfName) && ((object)Reader.NamespaceURI == (object)id54_Item))
            {
                o.DxfName = Reader.Value;
                paramsRead[4] = true;
            }
            else if (!paramsRead[5] && ((object)Reader.LocalName == (object)id71_UID) && ((object)Reader.NamespaceURI == (object)id54_Item))
            {
                // Stores the UID attribute as ElementID, the same mapping Read63_TabletMenuItem
                // uses.
                o.ElementID = Reader.Value;
                paramsRead[5] = true;
            }
            else if (!IsXmlnsAttribute(Reader.Name))
            {
                // Namespace declarations are ignored quietly; every other unmatched or repeated
                // attribute goes to UnknownNode with the action as its context.
                UnknownNode(o);
            }
        }

        // Back on the element so the empty-element test and ReadStartElement see the element node.
        Reader.MoveToElement();

        // A self-closing action has no revision, name, description or command; only its attribute
        // values are set.
        if (Reader.IsEmptyElement)
        {
            Reader.Skip();
            return o;
        }

        // Consumes the start tag before the child loop, which runs until the matching end tag.
        Reader.ReadStartElement();
        Reader.MoveToContent();

        while (Reader.NodeType != System.Xml.XmlNodeType.EndElement)
        {
            if (Reader.NodeType == System.Xml.XmlNodeType.Element)
            {
                // The Revision mapping matches the one in Read63_TabletMenuItem, so both item
                // types depend on the same CUIParser.currentFileVersion being set before reading
                // starts.
                if (!paramsRead[0] && ((object)Reader.LocalName == (object)id3_Revision))
                {
                    // In Pre2006 schema the Revision element maps to the SerializedRevision field while
                    // in Post2006 schema the Revision element maps to the CompatibilityRevision field
                    if (CUIParser.currentFileVersion < PostRioFileVer)
                    {
                        // In an older file a later ModifiedRev child overwrites this
                        // SerializedRevision, because the ModifiedRev branch is unguarded.
                        o.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
                        paramsRead[0] = true;
                    }
                    else
                    {
                        // In a newer file Revision goes to CompatibilityRevision, while
                        // ModifiedRev still writes SerializedRevision, so the two values stay
                        // apart.
                        o.CompatibilityRevision = Read3_Revision(isNullable: false, checkType: true);
                        paramsRead[0] = true;
                    }

                }
                else if ((object)Reader.LocalName == (object)id3_ModifiedRev)
                    o.SerializedRevision = Read3_Revision(isNullable: false, checkType: true);
                else if (!paramsRead[1] && ((object)Reader.LocalName == (object)id75_Name))
                {
                    // Name is read with Read11_XlateString into SerializedName. A second Name
                    // child is reported as unknown rather than replacing the first.
                    o.SerializedName = Read11_XlateString(isNullable: false, checkType: true);
                    paramsRead[1] = true;
                }
                else if (!paramsRead[2] && ((object)Reader.LocalName == (object)id80_Description))
                {
                    // Description follows the same first-one-wins rule as Name, through slot 2.
                    o.SerializedDescription = Read11_XlateString(isNullable: false, checkType: true);
                    paramsRead[2] = true;
                }
                else if (!paramsRead[3] && ((object)Reader.LocalName == (object)id33_MenuItem))
                {
                    // The MenuItem child holds only a macro reference, so a new DoubleClickCmd is
                    // built around it and becomes the action's command.
                    DoubleClickCmd doubleClickCmdTmp = new DoubleClickCmd();
                    // ReadMacroID consumes the MenuItem element, leaving the reader after it for
                    // the MoveToContent at the end of the pass.
                    doubleClickCmdTmp.MacroID = ReadMacroID(isNullable: false, checkType: true);
                    // Without a MenuItem child DoubleClickCmd is never assigned here and keeps
                    // whatever default DoubleClickAction gives it.
                    o.DoubleClickCmd = doubleClickCmdTmp;
                    paramsRead[3] = true;
                }
                else
                    UnknownNode(o);
            }
            else
                UnknownNode(o);
            // Moves to the next content node so the while test sees either another child or this
            // action's end tag.
            Reader.MoveToContent();
        }
        // Consumes the DoubleClickAction end tag, so Read_DoubleClickRoot's loop resumes on the
        // next sibling.
        ReadEndElement();
        return o;
    }


    /// <summary>
    /// Adds each element and attribute name used by the reader to Reader.NameTable and keeps the
    /// returned instance in a field. The Read methods compare Reader.LocalName to these fields by
    /// reference, so a name missing here never matches and its element falls to UnknownNode.
    /// </summary>
    protected override void InitIDs()
    {
        // NameTable.Add returns the stored instance, and adding a string again returns that same
        // instance. The order of the calls therefore does not change the result.
        id24_PopMenuRoot = Reader.NameTable.Add("PopMenuRoot");
        id_ContextPopMenuRoot = Reader.NameTable.Add("ContextPopMenuRoot");
        id138_SlideLibrary = Reader.NameTable.Add("SlideLibrary");
        id33_MenuItem = Reader.NameTable.Add("MenuItem");
        id15_ScreenMenuRoot = Reader.NameTable.Add("ScreenMenuRoot");
        id49_WorkspaceConfigRoot = Reader.NameTable.Add("WorkspaceConfigRoot");
        id5_MenuGroup = Reader.NameTable.Add("MenuGroup");
        id64_DockedFloatingIgnoreToggle = Reader.NameTable.Add("DockedFloatingIgnoreToggle");
        id106_Command = Reader.NameTable.Add("Command");
        id108_SmallImage = Reader.NameTable.Add("SmallImage");
        id119_MenuMacroID = Reader.NameTable.Add("MenuMacroID");
        id132_UseOwnIcon = Reader.NameTable.Add("UseOwnIcon");
        // Names are compared exactly, case included, so this lowercase entry matches only dockrow
        // elements or attributes spelled that way.
        id86_dockrow = Reader.NameTable.Add("dockrow");
        id63_ToolbarOrient = Reader.NameTable.Add("ToolbarOrient");
        id89_Orientation = Reader.NameTable.Add("Orientation");
        // Rows and the lowercase rows entry below are distinct strings and so two distinct atoms;
        // a comparison against one never matches the other.
        id141_Rows = Reader.NameTable.Add("Rows");
        id97_dockyval = Reader.NameTable.Add("dockyval");
        id56_MajorVersion = Reader.NameTable.Add("MajorVersion");
        id92_UseTransparency = Reader.NameTable.Add("UseTransparency");
        id112_DigitizerButtonRoot = Reader.NameTable.Add("DigitizerButtonRoot");
        id13_ScreenMenuItem = Reader.NameTable.Add("ScreenMenuItem");
        id66_OnOffIgnoreToggle = Reader.NameTable.Add("OnOffIgnoreToggle");
        id99_dockheight = Reader.NameTable.Add("dockheight");
        id91_AutoHide = Reader.NameTable.Add("AutoHide");
        id98_dockwidth = Reader.NameTable.Add("dockwidth");
        id16_ToolbarButton = Reader.NameTable.Add("ToolbarButton");
        id100_DefaultGroup = Reader.NameTable.Add("DefaultGroup");
        id38_Macro = Reader.NameTable.Add("Macro");
        id57_MinorVersion = Reader.NameTable.Add("MinorVersion");
        id134_pTargetAlias = Reader.NameTable.Add("pTargetAlias");
        id11_ImageMenu = Reader.NameTable.Add("ImageMenu");
        id133_MenuGrp = Reader.NameTable.Add("MenuGrp");
        id35_MenuAccelerator = Reader.NameTable.Add("MenuAccelerator");
        id58_UserVersion = Reader.NameTable.Add("UserVersion");
        id60_AccelKeyCombo = Reader.NameTable.Add("AccelKeyCombo");
        id62_XlateString = Reader.NameTable.Add("XlateString");
        id6_AcCustElement = Reader.NameTable.Add("AcCustElement");
        id47_Workspace = Reader.NameTable.Add("Workspace");
        id82_RevisionLabel = Reader.NameTable.Add("RevisionLabel");
        id26_ButtonGroup = Reader.NameTable.Add("ButtonGroup");
        id73_Display = Reader.NameTable.Add("Display");
        id32_MacroRef = Reader.NameTable.Add("MacroRef");
        id51_CommonItems = Reader.NameTable.Add("CommonItems");
        id45_WSPop = Reader.NameTable.Add("WSPop");
        id131_Control = Reader.NameTable.Add("Control");
        id107_HelpString = Reader.NameTable.Add("HelpString");
        id72_PartialMenuFile = Reader.NameTable.Add("PartialMenuFile");
        id55_Date = Reader.NameTable.Add("Date");
        id122_KeyState = Reader.NameTable.Add("KeyState");
        id137_DialogTitle = Reader.NameTable.Add("DialogTitle");
        id71_UID = Reader.NameTable.Add("UID");
        id103_CommandPosition = Reader.NameTable.Add("CommandPosition");
        id1_CustSection = Reader.NameTable.Add("CustSection");
        id29_OverrideKey = Reader.NameTable.Add("OverrideKey");
        id87_dockcolumn = Reader.NameTable.Add("dockcolumn");
        id121_Code = Reader.NameTable.Add("Code");
        id93_TransparencyAmount = Reader.NameTable.Add("TransparencyAmount");
        id19_Toolbar = Reader.NameTable.Add("Toolbar");
        id142_Columns = Reader.NameTable.Add("Columns");
        id118_bUseVirtual = Reader.NameTable.Add("bUseVirtual");
        id117_VirtualChar = Reader.NameTable.Add("VirtualChar");
        id129_IsSeparator = Reader.NameTable.Add("IsSeparator");
        id_IsRowBreak = Reader.NameTable.Add("IsRowBreak");
        id140_TabletArea = Reader.NameTable.Add("TabletArea");
        id110_ResourceImage = Reader.NameTable.Add("ResourceImage");
        id14_ScreenMenu = Reader.NameTable.Add("ScreenMenu");
        id28_OverrideItem = Reader.NameTable.Add("OverrideItem");
        id34_Accelerator = Reader.NameTable.Add("Accelerator");
        id8_TabletMenu = Reader.NameTable.Add("TabletMenu");
        id81_pUID = Reader.NameTable.Add("pUID");
        // The same string is added again as id_LSPFile further down. Both fields then refer to one
        // instance, so a comparison against either field matches the same name.
        id113_LSPFile = Reader.NameTable.Add("LSPFile");
        id61_Image = Reader.NameTable.Add("Image");
        id48_WorkspaceConfig = Reader.NameTable.Add("WorkspaceConfig");
        id53_Time = Reader.NameTable.Add("Time");
        id74_myWorkspace = Reader.NameTable.Add("myWorkspace");
        id95_Width = Reader.NameTable.Add("Width");
        id124_BlankLine = Reader.NameTable.Add("BlankLine");
        id83_xval = Reader.NameTable.Add("xval");
        id77_ScrollBars = Reader.NameTable.Add("ScrollBars");
        id39_MenuMacro = Reader.NameTable.Add("MenuMacro");
        id31_OverrideRoot = Reader.NameTable.Add("OverrideRoot");
        id85_rows = Reader.NameTable.Add("rows");
        id139_SlideName = Reader.NameTable.Add("SlideName");
        id126_mnemonic = Reader.NameTable.Add("mnemonic");
        id40_MacroGroup = Reader.NameTable.Add("MacroGroup");
        id104_Citizen = Reader.NameTable.Add("Citizen");
        id105_type = Reader.NameTable.Add("type");
        id111_MouseButtonRoot = Reader.NameTable.Add("MouseButtonRoot");
        id21_PopMenuRef = Reader.NameTable.Add("PopMenuRef");
        id36_AcceleratorRoot = Reader.NameTable.Add("AcceleratorRoot");
        id4_Header = Reader.NameTable.Add("Header");
        id130_strDiesel = Reader.NameTable.Add("strDiesel");
        id128_diesel = Reader.NameTable.Add("diesel");
        id46_WSPopRoot = Reader.NameTable.Add("WSPopRoot");
        id84_yval = Reader.NameTable.Add("yval");
        id67_MacroType = Reader.NameTable.Add("MacroType");
        id78_ScreenMenus = Reader.NameTable.Add("ScreenMenus");
        id65_YesNoIgnoreToggle = Reader.NameTable.Add("YesNoIgnoreToggle");
        id50_WorkspaceRoot = Reader.NameTable.Add("WorkspaceRoot");
        id52_CommonConfiguration = Reader.NameTable.Add("CommonConfiguration");
        id20_ToolbarRoot = Reader.NameTable.Add("ToolbarRoot");
        id37_MenuRoot = Reader.NameTable.Add("MenuRoot");
        id88_DockFloat = Reader.NameTable.Add("DockFloat");
        id10_ImageMenuItem = Reader.NameTable.Add("ImageMenuItem");
        id42_WSESWRoot = Reader.NameTable.Add("WSESWRoot");
        id96_dockxval = Reader.NameTable.Add("dockxval");
        id80_Description = Reader.NameTable.Add("Description");
        id123_Alias = Reader.NameTable.Add("Alias");
        // This atom is what the attribute branches compare Reader.NamespaceURI against, so every
        // recognized attribute must be in this namespace.
        id54_Item = Reader.NameTable.Add("");
        id116_AccelChar = Reader.NameTable.Add("AccelChar");
        id9_TabletMenuRoot = Reader.NameTable.Add("TabletMenuRoot");
        id69_ControlType = Reader.NameTable.Add("ControlType");
        id90_AllowDock = Reader.NameTable.Add("AllowDock");

        id12_ImageMenuRoot = Reader.NameTable.Add("ImageMenuRoot");
        id68_AccelKeys = Reader.NameTable.Add("AccelKeys");
        id41_WSESW = Reader.NameTable.Add("WSESW");
        id125_hasDiesel = Reader.NameTable.Add("hasDiesel");
        id43_WSToolbar = Reader.NameTable.Add("WSToolbar");
        id59_Label = Reader.NameTable.Add("Label");
        id79_LayoutModelTabs = Reader.NameTable.Add("LayoutModelTabs");
        id27_ButtonRoot = Reader.NameTable.Add("ButtonRoot");
        id17_ToolbarFlyout = Reader.NameTable.Add("ToolbarFlyout");
        id136_StartLine = Reader.NameTable.Add("StartLine");
        id30_Override = Reader.NameTable.Add("Override");
        id44_WSToolbarRoot = Reader.NameTable.Add("WSToolbarRoot");
        id75_Name = Reader.NameTable.Add("Name");
        id25_ButtonItem = Reader.NameTable.Add("ButtonItem");
        id114_KeyCombo = Reader.NameTable.Add("KeyCombo");
        id76_xlate = Reader.NameTable.Add("xlate");
        id18_ToolbarControl = Reader.NameTable.Add("ToolbarControl");
        id22_PopMenuItem = Reader.NameTable.Add("PopMenuItem");
        id109_LargeImage = Reader.NameTable.Add("LargeImage");
        id135_FlyoutName = Reader.NameTable.Add("FlyoutName");
        id23_PopMenu = Reader.NameTable.Add("PopMenu");
        // Revision and ModifiedRev are separate atoms, which lets the Read methods send them to
        // different branches with different revision handling.
        id3_Revision = Reader.NameTable.Add("Revision");
        id3_ModifiedRev = Reader.NameTable.Add("ModifiedRev");
        id115_accKeys = Reader.NameTable.Add("accKeys");
        id7_TabletMenuItem = Reader.NameTable.Add("TabletMenuItem");
        id94_Height = Reader.NameTable.Add("Height");
        id120_Key = Reader.NameTable.Add("Key");
        // CommandName is added again later as id_TTCommandName. Add returns the same instance, so
        // both fields match the same local name.
        id102_CommandName = Reader.NameTable.Add("CommandName");
        id101_ClassName = Reader.NameTable.Add("ClassName");
        id70_ToolbarVisible = Reader.NameTable.Add("ToolbarVisible");
        id127_mnemonicIndex = Reader.NameTable.Add("mnemonicIndex");
        // Starting in 2009 the name of the ModelLayoutIgnoreToggle element is different
        id177_ModelLayoutIgnoreToggle = Reader.NameTable.Add("StartOn");
        id22_XlateStringRef = Reader.NameTable.Add("XlateStringRef");
        id132_NameRef = Reader.NameTable.Add("NameRef");
        id3_FileVersion = Reader.NameTable.Add("FileVersion");
        id57_IncrementalVersion = Reader.NameTable.Add("IncrementalVersion");
        id_DoubleClickRoot = Reader.NameTable.Add("DoubleClickRoot");
        id_DoubleClickAction = Reader.NameTable.Add("DoubleClickAction");
        id_DxfName = Reader.NameTable.Add("DxfName");

        id_ToolPanelRoot = Reader.NameTable.Add("ToolPanelRoot");
        id143_PanelSetRoot = Reader.NameTable.Add("PanelSetRoot");
        id_Ribbon = Reader.NameTable.Add("Ribbon");
        // The field named for a root matches elements named RibbonContent; the comparison uses
        // only the string added here.
        id_RibbonContentRoot = Reader.NameTable.Add("RibbonContent");
        id_WSPanelRoot = Reader.NameTable.Add("WSPanelRoot");
        id_WSRibbonRoot = Reader.NameTable.Add("WSRibbonRoot");        
        id_WSRibbonTabSourceReference = Reader.NameTable.Add("WSRibbonTabSourceReference");
        id_WSRibbonPanelSourceReference = Reader.NameTable.Add("WSRibbonPanelSourceReference");
        id_WSPanel = Reader.NameTable.Add("WSPanel");        
        id144_ToolPanel = Reader.NameTable.Add("ToolPanel");
        // Matches elements named DefaultWorkspace, not WSDefaultWorkspace; the field name is not
        // part of the comparison.
        id_WSDefaultWorkspace = Reader.NameTable.Add("DefaultWorkspace");
        id_Script = Reader.NameTable.Add("Script");
        id_DisplayName = Reader.NameTable.Add("DisplayName");
        id_Loader = Reader.NameTable.Add("Loader");

        //panels/panelset stuff
        id_PanelSet = Reader.NameTable.Add("PanelSet");
        id_Panel = Reader.NameTable.Add("Panel");
        // The field matches elements named PanelItemRef, because only the string added here is
        // compared.
        id_ToolPanelRef = Reader.NameTable.Add("PanelItemRef");
        id_DrawSeparator = Reader.NameTable.Add("DrawSeparator");
        

        // Ribbon root content
        id_StatusBar = Reader.NameTable.Add("StatusBar");
        id_NavigationBar = Reader.NameTable.Add("NavigationBar");
        id_ToolTip = Reader.NameTable.Add("ToolTip");
        // Shares its instance with id102_CommandName, since the string is already in the name
        // table from the earlier call.
        id_TTCommandName = Reader.NameTable.Add("CommandName");
        id_TTCLICommand = Reader.NameTable.Add("CLICommand");
        id_TTEnableHelp = Reader.NameTable.Add("EnableHelp");
        id_TTHelpSource = Reader.NameTable.Add("HelpSource");
        id_TTHelpTopic = Reader.NameTable.Add("HelpTopic");
        id_TTBasicContent = Reader.NameTable.Add("BasicContent");
        id_TTExtendedContent = Reader.NameTable.Add("ExtendedContent");
        id_TTUriSource = Reader.NameTable.Add("UriSource");
        id_TTSourceKey = Reader.NameTable.Add("SourceKey");
        id_FileReferences = Reader.NameTable.Add("FileReferences");
        id_ToolTipFileReferences = Reader.NameTable.Add("ToolTipFileReferences");
        id_FileRefContentSources = Reader.NameTable.Add("ContentSources");
        id_FileRefContentSource = Reader.NameTable.Add("ContentSource");
        id_RolloverTooltipRoot = Reader.NameTable.Add("RolloverTooltipRoot");
        id_QuickPropertiesRoot = Reader.NameTable.Add("QuickPropertiesRoot");
        id_QuickObjectType = Reader.NameTable.Add("QuickObjectType");
        id_QuickProperties = Reader.NameTable.Add("QuickProperties");
        id_QuickObjectPropertyCategory = Reader.NameTable.Add("QuickObjectPropertyCategory");
        id_QuickObjectProperty = Reader.NameTable.Add("QuickObjectProperty");
        id_QuickClassName = Reader.NameTable.Add("QuickClassName");

        // Dynamic properties common
        id_Tags = Reader.NameTable.Add("Tags");
        id_SubtypeGUID = Reader.NameTable.Add("SubtypeGUID");
        id_HasSubtypes = Reader.NameTable.Add("HasSubtypes");
        id_CustomType = Reader.NameTable.Add("CustomType");
        id_Subtypes = Reader.NameTable.Add("Subtypes");
        id_Dispid = Reader.NameTable.Add("Dispid");
        id_Guid = Reader.NameTable.Add("Guid");
        id_CompareByGuid = Reader.NameTable.Add("CompareByGuid");
        id_CategoryId = Reader.NameTable.Add("CategoryId");

        id_MenuBar = Reader.NameTable.Add("MenuBar");
        
        //Ribbon attributes
        id_TabId = Reader.NameTable.Add("TabId");
        id_PanelId = Reader.NameTable.Add("PanelId");
        id_ResizeStyle = Reader.NameTable.Add("ResizeStyle");
        id_Show = Reader.NameTable.Add("Show");
        id_RibbonRoot = Reader.NameTable.Add("RibbonRoot");
        id_RibbonPanelSourceCollection = Reader.NameTable.Add("RibbonPanelSourceCollection");                
        id_RibbonTabSourceCollection = Reader.NameTable.Add("RibbonTabSourceCollection");
        id_RibbonTabSelectors = Reader.NameTable.Add("RibbonTabSelectors");
        id_RibbonTabSelector = Reader.NameTable.Add("RibbonTabSelector");
        id_Title = Reader.NameTable.Add("Title");
        //Ribbon Controls
        id_RibbonCommandButton = Reader.NameTable.Add("RibbonCommandButton");
        id_RibbonControl = Reader.NameTable.Add("RibbonControl");
        id_Id = Reader.NameTable.Add("Id");
        id_RibbonRow = Reader.NameTable.Add("RibbonRow");
        id_RibbonRowPanel = Reader.NameTable.Add("RibbonRowPanel");
        id_RibbonFoldPanel = Reader.NameTable.Add("RibbonFoldPanel");
        id_Text = Reader.NameTable.Add("Text");
        id_Size = Reader.NameTable.Add("Size");
        id_ShowText = Reader.NameTable.Add("ShowText");
        id_RibbonTabSource = Reader.NameTable.Add("RibbonTabSource");
        id_RibbonPanelSourceReference = Reader.NameTable.Add("RibbonPanelSourceReference");       
        id_RibbonPanelSource = Reader.NameTable.Add("RibbonPanelSource");
        id_RibbonSplitButton = Reader.NameTable.Add("RibbonSplitButton");
        id_IsSplit = Reader.NameTable.Add("IsSplit");
        id_IsSynchronizedWithCurrentItem = Reader.NameTable.Add("IsSynchronizedWithCurrentItem");
        id_ListStyle = Reader.NameTable.Add("ListStyle");
        id_ListImageSize = Reader.NameTable.Add("ListImageSize");
        id_RibbonSeparator = Reader.NameTable.Add("RibbonSeparator");
        id_RibbonPanelBreak = Reader.NameTable.Add("RibbonPanelBreak");
        id_SeparatorStyle = Reader.NameTable.Add("SeparatorStyle");
        id_IsCheckable = Reader.NameTable.Add("IsCheckable");
        id_RibbonCommandToggleButton = Reader.NameTable.Add("RibbonCommandToggleButton");
        id_RibbonToggleButton = Reader.NameTable.Add("RibbonToggleButton");
        id_OnMacro = Reader.NameTable.Add("OnMacro");
        id_OffMacro = Reader.NameTable.Add("OffMacro");
        id_SystemVariable = Reader.NameTable.Add("SystemVariable");
        id_OffCondition = Reader.NameTable.Add("OffCondition");
        id_PanelSourceId = Reader.NameTable.Add("PanelSourceId");
        // The dot is part of the local name, so only an element named exactly
        // RibbonContent.MenuMacroId matches; nothing here splits the name into parts.
        id_RibbonContent_MenuMacroId = Reader.NameTable.Add("RibbonContent.MenuMacroId");
        id_ResourceImage_ImageResourceId = Reader.NameTable.Add("ResourceImage.ImageResourceId");
        id_ResourceImage_LargeImageResourceId = Reader.NameTable.Add("ResourceImage.LargeImageResourceId");
        id_ButtonStyle = Reader.NameTable.Add("ButtonStyle");
        id_IsInSlideoutPanel = Reader.NameTable.Add("IsInSlideoutPanel");
        id_SourceItemName = Reader.NameTable.Add("SourceItemName");
        id_RibbonCommandToggleButton_OffMacro = Reader.NameTable.Add("RibbonCommandToggleButton.OffMacro");
        id_RibbonCommandToggleButton_OnMacro = Reader.NameTable.Add("RibbonCommandToggleButton.OnMacro");
        id_RibbonCommandToggleButton_SystemVariable = Reader.NameTable.Add("RibbonCommandToggleButton.SystemVariable");
        id_RibbonCommandToggleButton_OffCondition = Reader.NameTable.Add("RibbonCommandToggleButton.OffCondition");
        id_ControlName = Reader.NameTable.Add("ControlName");
        id_SystemVariableValue = Reader.NameTable.Add("SystemVariableValue");
        id_SystemVariableName = Reader.NameTable.Add("SystemVariableName");
        id_IsEnabledInModelSpace = Reader.NameTable.Add("IsEnabledInModelSpace");
        id_IsEnabledInPaperSpace = Reader.NameTable.Add("IsEnabledInPaperSpace");
        id_IsEnabledInBlockEditor = Reader.NameTable.Add("IsEnabledInBlockEditor");
        id_RibbonSystemVariableDropDownButton = Reader.NameTable.Add("RibbonSystemVariableDropDownButton");
        // Matched as one whole dotted local name, like the other dotted entries in this list.
        id_SystemVariableDropDownButton_SystemVariableValue = Reader.NameTable.Add("SystemVariableDropDownButton.SystemVariableValue");
        id_SourceId = Reader.NameTable.Add("SourceId");

        //Tabs
        id_RibbonTabSet = Reader.NameTable.Add("RibbonTabSet");
        id_RibbonTab = Reader.NameTable.Add("RibbonTab");        
        id_RibbonPanel = Reader.NameTable.Add("RibbonPanel");        
        id_MinWidth = Reader.NameTable.Add("MinWidth");
        id_MaxWidth = Reader.NameTable.Add("MaxWidth");
        id_MinHeight = Reader.NameTable.Add("MinHeight");
        id_MaxHeight = Reader.NameTable.Add("MaxHeight");
        id_ExtendedMinWidth = Reader.NameTable.Add("ExtendedMinWidth");
        id_Rule = Reader.NameTable.Add("Rule");
        id_Tabs = Reader.NameTable.Add("Tabs");

        // Ribbon workspace ids
        id_RibbonWorkspaceCollection = Reader.NameTable.Add("RibbonWorkspaceCollection");
        id_RibbonWorkspace = Reader.NameTable.Add("RibbonWorkspace");
        id_RibbonWorkspace_Tabs = Reader.NameTable.Add("RibbonWorkspace.Tabs");
        id_RibbonWorkspaceTabCollection = Reader.NameTable.Add("RibbonWorkspaceTabCollection");
        id_RibbonWorkspaceTab = Reader.NameTable.Add("RibbonWorkspaceTab");
        id_IsVisibleInTab = Reader.NameTable.Add("IsVisibleInTab");
        id_IsFloating = Reader.NameTable.Add("IsFloating");
        id_RibbonWorkspace_ToolPaletteGroup = Reader.NameTable.Add("RibbonWorkspace.ToolPaletteGroup");        
        id_InitialFloatingLocation = Reader.NameTable.Add("InitialFloatingLocation");
        id_AutoHideMode = Reader.NameTable.Add("AutoHideMode");
        id_LockMode = Reader.NameTable.Add("LockMode");

        id_ShowPanelTitleInHorizontalOrientation = Reader.NameTable.Add("ShowPanelTitleInHorizontalOrientation");
        id_ShowPanelTitleInVerticalOrientation = Reader.NameTable.Add("ShowPanelTitleInVerticalOrientation");

        id_IsActive = Reader.NameTable.Add("IsActive");
        id_RibbonProperty_HiddenInEditor = Reader.NameTable.Add("RibbonProperty.HiddenInEditor");
        id_HiddenInEditor = Reader.NameTable.Add("HiddenInEditor");
        id_Module = Reader.NameTable.Add("Module");

        // Quick Access Toolbar
        id_WSQuickAccessToolbarRoot = Reader.NameTable.Add("WSQuickAccessToolbarRoot");
        id_WSQuickAccessToolbarReference = Reader.NameTable.Add("WSQuickAccessToolbarReference");
        id_QuickAccessToolbarRoot = Reader.NameTable.Add("QuickAccessToolbarRoot");
        id_QuickAccessToolbar = Reader.NameTable.Add("QuickAccessToolbar");
        id_ToolbarId = Reader.NameTable.Add("ToolbarId");
        id_LSPFiles = Reader.NameTable.Add("LSPFiles");
        // Returns the instance already stored for id113_LSPFile, so the two fields match the same
        // name.
        id_LSPFile = Reader.NameTable.Add("LSPFile");    

        id_Behavior = Reader.NameTable.Add("Behavior");

        id_RibbonDataBoundDropDown = Reader.NameTable.Add("RibbonDataBoundDropDown");
        id_KeyTip = Reader.NameTable.Add("KeyTip");

        // Added for 2009
        id_DefaultDisplay = Reader.NameTable.Add("DefaultDisplay");
        id_RibbonButton = Reader.NameTable.Add("RibbonButton");
        id_RibbonGalleryControl = Reader.NameTable.Add("RibbonGalleryControl");
        id_DisplayMode = Reader.NameTable.Add("DisplayMode");
        id_DisplayType = Reader.NameTable.Add("DisplayType");                
        id_HelpId = Reader.NameTable.Add("HelpId");

        // Quick access bar
        id_QuickAccessToolbarItems = Reader.NameTable.Add("QuickAccessToolbarItems");
        id_QuickAccessToolbarItem = Reader.NameTable.Add("QuickAccessToolbarItem");
        id_ToolPaletteGroup = Reader.NameTable.Add("ToolPaletteGroup");
        id_RibbonControlBase = Reader.NameTable.Add("RibbonControlBase");
        // The spelling CommandID is what must appear in the document. An element named CommandId
        // would not match this atom.
        id_CommandId = Reader.NameTable.Add("CommandID");
        id_CommandType = Reader.NameTable.Add("CommandType");
        id_Grouping = Reader.NameTable.Add("Grouping");
        id_GroupName = Reader.NameTable.Add("GroupName");
        id_DialogBoxLauncher = Reader.NameTable.Add("DialogBoxLauncher");       
        id_QuickAccessToolbarStandardItem = Reader.NameTable.Add("QuickAccessToolbarStandardItem");

        // Added for 2010
        // Ribbon tooltips
        id_TooltipTitle = Reader.NameTable.Add("TooltipTitle");
        id_FloatingGroup = Reader.NameTable.Add("FloatingGroup");
        id_FloatingOrder = Reader.NameTable.Add("FloatingOrder");
        id_FloatingOrientation = Reader.NameTable.Add("FloatingOrientation");
        id_WorkspaceBehavior = Reader.NameTable.Add("WorkspaceBehavior");
        // RibbonPanel        
        id_ResizePriority = Reader.NameTable.Add("ResizePriority");
        // RibbonPanelSourceReference
        id_TopJustify = Reader.NameTable.Add("TopJustify");
        id_DefaultSize = Reader.NameTable.Add("DefaultSize");
        id_MinimumSize = Reader.NameTable.Add("MinimumSize");
        id_MaximumSize = Reader.NameTable.Add("MaximumSize");
        // The last name added. Any name a Read method compares against must be added in this
        // method before reading begins.
        id_PanelResizeOrder = Reader.NameTable.Add("PanelResizeOrder");
    }
}
}

#pragma warning restore 1591
