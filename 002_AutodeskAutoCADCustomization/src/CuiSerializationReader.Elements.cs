/*
 * Reads customization elements from XML by reflection. ReadElementInto maps each attribute to a
 * member of the target object and walks the child elements, offering each to a caller-supplied
 * callback before handling revisions, images, macro references and translatable strings itself.
 * ReadList, ReadMenu, ReadToolbarInto and ReadRibbonContainer build on it with lambdas that
 * create, read and add children; most add only items whose IsCompatible is true. The per-type
 * readers compose these helpers recursively. Each reader starts with Reader on its element's start
 * tag and leaves it past that element's end.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// The readers for the elements that CuiSerializationWriter writes and that the other reader
    /// parts call: each reads back the attributes and children the writer wrote for its element.
    /// An element's attributes go to the member of the element's class the writer read them from
    /// (by the writer's attribute name), its Revision/ModifiedRev children to the compatibility and
    /// modified revisions, its translatable strings to the Serialized* members, its images and its
    /// macro reference to their members; other children are read by the element's own reader.
    /// </summary>
    internal partial class CuiSerializationReader
    {
        /// <summary>Attribute names the writer uses for members of another name.</summary>
        private static readonly Dictionary<string, string> AttributeMembers = new Dictionary<string, string>
        {
            { "UID", "ElementID" }, { "xval", "XCoordinate" }, { "yval", "YCoordinate" }, { "rows", "Rows" },
            { "dockrow", "DockRow" }, { "dockcolumn", "DockColumn" }, { "dockxval", "DockColumn" },
            { "dockyval", "DockRow" }, { "dockwidth", "DockWidth" }, { "dockheight", "DockHeight" },
            { "pTargetAlias", "ToolbarReference" }, { "DefaultWorkspace", "SerializedDefaultWorkspace" },
            { "TabletArea", "TabletArea" },
        };

        /// <summary>
        /// Reads the current element into o: attributes (with per-element names in names), then
        /// children; child(name) reads a child the element itself knows and returns true.
        /// </summary>
        private void ReadElementInto(object o, Dictionary<string, string> names, Func<string, bool> child)
        {
            // Each attribute name is looked up first in names, then in AttributeMembers, and
            // otherwise used as the member name. For example, UID becomes ElementID by default but
            // PanelReference with PanelRefNames, and both dockxval and dockcolumn set DockColumn.
            while (Reader.MoveToNextAttribute())
            {
                // Namespace declarations are not data, so they are skipped before any member
                // lookup.
                if (IsXmlnsAttribute(Reader.Name))
                    continue;
                string member;
                if (names == null || !names.TryGetValue(Reader.LocalName, out member))
                    if (!AttributeMembers.TryGetValue(Reader.LocalName, out member))
                        member = Reader.LocalName;
                // An attribute with no writable member of that name goes to UnknownNode and the
                // read continues; a conversion failure inside SetMember still throws.
                if (!SetMember(o, member, Reader.Value))
                    UnknownNode(o);
            }
            // Moves back from the attribute node to the element itself, so that IsEmptyElement and
            // ReadStartElement test the element.
            Reader.MoveToElement();
            // A self-closing element has no end tag. Without this Skip, the loop would stop at the
            // parent's end tag and ReadEndElement would consume it.
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                return;
            }
            Reader.ReadStartElement();
            // MoveToContent passes over whitespace, comments and processing instructions, so the
            // loop sees only elements, text and end tags.
            Reader.MoveToContent();
            // The loop advances only because every branch consumes the current child, including
            // any callback that returns true.
            while (Reader.NodeType != XmlNodeType.EndElement)
            {
                if (Reader.NodeType == XmlNodeType.Element)
                {
                    string name = Reader.LocalName;
                    // The element's own callback comes first, so a type can claim a child name,
                    // such as Name or Alias, before the generic handling below sees it.
                    if (child != null && child(name))
                    {
                    }
                    else if (name == "Revision")
                    {
                        Revision rev = Read3_Revision(false, true);
                        // Before PostRioFileVer, Revision holds the modified revision, and the
                        // compatibility revision becomes Revision(16, 2, its UserVersion), using 0
                        // when it reads as null. In newer files Revision is the compatibility
                        // revision and ModifiedRev the modified one. CUIParser.currentFileVersion
                        // must already be set for the file being read.
                        if (CUIParser.currentFileVersion < PostRioFileVer)
                        {
                            SetMember(o, "SerializedRevision", rev);
                            SetMember(o, "CompatibilityRevision", new Revision(16, 2, rev == null ? 0 : rev.UserVersion));
                        }
                        else
                            SetMember(o, "CompatibilityRevision", rev);
                    }
                    else if (name == "ModifiedRev")
                        SetMember(o, "SerializedRevision", Read3_Revision(false, true));
                    else if (name == "SmallImage" || name == "LargeImage")
                        SetMember(o, name, ReadImage(false, true));
                    else if (name == "MenuItem")
                        SetMember(o, "MacroID", ReadMacroID(false, true));
                    else if (FindMember(o.GetType(), "Serialized" + name) is MemberInfo m && MemberType(m) == typeof(XlateString))
                        SetMember(o, "Serialized" + name, Read11_XlateString(false, true));
                    else
                        UnknownNode(o);
                }
                else
                    UnknownNode(o);
                Reader.MoveToContent();
            }
            // Consumes this element's end tag, which leaves Reader on the next node as the calling
            // reader expects.
            ReadEndElement();
        }

        /// <summary>
        /// Walks from the type up through its base classes with DeclaredOnly, so private members
        /// declared on a base are found and a derived member of the same name wins. Within one
        /// class a writable property beats a field; a get-only property is passed over. Names match
        /// case-sensitively, which is why PropertyNames maps Dispid to dispid. Returns null when
        /// nothing matches.
        /// </summary>
        private static MemberInfo FindMember(Type type, string name)
        {
            for (Type t = type; t != null; t = t.BaseType)
            {
                const BindingFlags flags = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.DeclaredOnly;
                PropertyInfo p = t.GetProperty(name, flags);
                if (p != null && p.CanWrite)
                    return p;
                FieldInfo f = t.GetField(name, flags);
                if (f != null)
                    return f;
            }
            return null;
        }

        /// <summary>
        /// Only properties and fields reach here, since FindMember returns nothing else.
        /// </summary>
        private static Type MemberType(MemberInfo m)
        {
            return m is PropertyInfo ? ((PropertyInfo)m).PropertyType : ((FieldInfo)m).FieldType;
        }

        /// <summary>Sets a member of o from a value or from the text the writer made of it.</summary>
        private static bool SetMember(object o, string name, object value)
        {
            MemberInfo m = FindMember(o.GetType(), name);
            // False only when no member exists, which lets ReadElementInto report the attribute as
            // unknown.
            if (m == null)
                return false;
            Type type = MemberType(m);
            string s = value as string;
            // Only strings are converted, and only for non-string members; typed values such as
            // Revision or XlateString objects, and null, are assigned as they are.
            if (s != null && type != typeof(string))
                value = ConvertText(type, s);
            if (m is PropertyInfo)
                ((PropertyInfo)m).SetValue(o, value, null);
            else
                ((FieldInfo)m).SetValue(o, value);
            return true;
        }

        /// <summary>
        /// XmlConvert uses XML lexical forms: booleans accept true, false, 1 and 0, and doubles
        /// need a dot as decimal separator whatever the current culture. Other types go through
        /// Convert.ChangeType with the invariant culture.
        /// </summary>
        private static object ConvertText(Type type, string s)
        {
            if (type.IsEnum)
                return ReadEnum(type, s);
            if (type == typeof(bool))
                return XmlConvert.ToBoolean(s);
            if (type == typeof(int))
                return XmlConvert.ToInt32(s);
            if (type == typeof(double))
                return XmlConvert.ToDouble(s);
            return Convert.ChangeType(s, type, System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>An enum value from the name the writer gave it (its XmlEnum name, its own name, or its number).</summary>
        private static object ReadEnum(Type type, string s)
        {
            // Fields are tried in declaration order, and the first match wins. A match is its
            // XmlEnum name, its own name, or its own name equal to the text with a leading
            // underscore.
            foreach (FieldInfo f in type.GetFields(BindingFlags.Public | BindingFlags.Static))
            {
                XmlEnumAttribute xe = (XmlEnumAttribute)Attribute.GetCustomAttribute(f, typeof(XmlEnumAttribute));
                if ((xe != null && xe.Name == s) || f.Name == s || f.Name == "_" + s)
                    return f.GetValue(null);
            }
            long number;
            // Text that matches no name but parses as an integer becomes that number, even when no
            // member defines it; for example, "7" gives the value 7.
            if (long.TryParse(s, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, out number))
                return Enum.ToObject(type, number);
            // Text that is neither a name nor a number throws InvalidOperationException naming the
            // text and the enum type.
            throw CreateUnknownConstantException(s, type);
        }

        private static Exception CreateUnknownConstantException(string s, Type type)
        {
            return new InvalidOperationException(string.Format("Instance validation error: '{0}' is not a valid value for {1}.", s, type.Name));
        }

        private T ReadEnumValue<T>(string s)
        {
            return (T)ReadEnum(typeof(T), s);
        }

        /// <summary>
        /// Typed wrappers that turn an attribute string into one specific enum through ReadEnum.
        /// </summary>
        private Orientation Read_ControlOrientation(string s) { return ReadEnumValue<Orientation>(s); }
        private RibbonButtonStyle Read_RibbonButtonStyle(string s) { return ReadEnumValue<RibbonButtonStyle>(s); }
        private RibbonFoldPanelItemSize Read_RibbonFoldPanelItemSize(string s) { return ReadEnumValue<RibbonFoldPanelItemSize>(s); }
        private RibbonFoldPanelResizeStyle Read_RibbonFoldPanelResizeStyle(string s) { return ReadEnumValue<RibbonFoldPanelResizeStyle>(s); }
        private RibbonItemSize Read_RibbonItemSize(string s) { return ReadEnumValue<RibbonItemSize>(s); }
        private RibbonRowPanelResizeStyle Read_RibbonRowPanelResizeStyle(string s) { return ReadEnumValue<RibbonRowPanelResizeStyle>(s); }
        private RibbonSplitButtonListStyle Read_RibbonSplitButtonListStyle(string s) { return ReadEnumValue<RibbonSplitButtonListStyle>(s); }

        /// <summary>A translatable string: its xlate and UID attributes and its text.</summary>
        private XlateString Read11_XlateString(bool isNullable, bool checkType)
        {
            // With isNullable true, ReadNull decides whether the element stands for null; every
            // call in these readers passes false.
            if (isNullable && ReadNull())
                return null;
            XlateString o = new XlateString();
            // Only xlate and UID are recognized here; any other non-namespace attribute goes to
            // UnknownNode.
            while (Reader.MoveToNextAttribute())
            {
                if (Reader.LocalName == "xlate")
                    o.xlate = XmlConvert.ToBoolean(Reader.Value);
                else if (Reader.LocalName == "UID")
                    o.UID = Reader.Value;
                else if (!IsXmlnsAttribute(Reader.Name))
                    UnknownNode(o);
            }
            Reader.MoveToElement();
            // A self-closing element gives empty text rather than null. Otherwise
            // ReadElementString returns the text, moves past the end tag, and throws if the
            // element has child elements.
            if (Reader.IsEmptyElement)
            {
                Reader.Skip();
                o.Text = "";
            }
            else
                o.Text = Reader.ReadElementString();
            return o;
        }

        private WorkspaceConfig Read10_WorkspaceConfig(bool isNullable, bool checkType)
        {
            if (isNullable && ReadNull())
                return null;
            WorkspaceConfig o = new WorkspaceConfig();
            // A workspace configuration has only attributes and generic children, so no callback
            // is given.
            ReadElementInto(o, null, null);
            return o;
        }

        /// <summary>A workspace: its settings, name, description and the menus, toolbars, windows, quick access toolbar and ribbon it shows.</summary>
        private Workspace Read12_Workspace(bool isNullable, bool checkType)
        {
            if (isNullable && ReadNull())
                return null;
            Workspace o = new Workspace();
            // The pop-menu and toolbar entries both carry pUID but map it to different members,
            // PopMenuID and ToolbarId, so those names go per call rather than into
            // AttributeMembers.
            ReadElementInto(o, null, name =>
            {
                switch (name)
                {
                    case "WSPopRoot":
                        // Passing the collection as ReadList's owner means attributes on the root
                        // element are set on the collection object.
                        ReadList(o.WorkspacePopMenus, "WSPop", () => { WorkspacePopMenu p = new WorkspacePopMenu(); ReadElementInto(p, new Dictionary<string, string> { { "pUID", "PopMenuID" } }, null); return p; }, p => o.WorkspacePopMenus.Add((WorkspacePopMenu)p));
                        return true;
                    case "WSToolbarRoot":
                        ReadList(o.WorkspaceToolbars, "WSToolbar", () => { WorkspaceToolbar t = new WorkspaceToolbar(); ReadElementInto(t, new Dictionary<string, string> { { "pUID", "ToolbarId" } }, null); return t; }, t => o.WorkspaceToolbars.Add((WorkspaceToolbar)t));
                        return true;
                    case "WSQuickAccessToolbarRoot":
                        Read_WSQuickAccessToolbarRoot(o, false, true);
                        return true;
                    case "WSESWRoot":
                        ReadList(o.DockableWindows, "WSESW", () => { WorkspaceDockableWindow w = new WorkspaceDockableWindow(); ReadElementInto(w, null, null); return w; }, w => o.DockableWindows.Add((WorkspaceDockableWindow)w));
                        return true;
                    case "WSRibbonRoot":
                        // The ribbon root is read into the workspace's existing
                        // WorkspaceRibbonRoot object rather than a new one.
                        Read_WSRibbonRoot(o.WorkspaceRibbonRoot, false, true);
                        return true;
                }
                // Returning false hands other child names to ReadElementInto's generic handling.
                return false;
            });
            return o;
        }

        /// <summary>Reads the children named itemName of the current element, each through read, handing compatible ones to add.</summary>
        private void ReadList(object owner, string itemName, Func<CustomizationElement> read, Action<CustomizationElement> add)
        {
            // The owner receives the list element's own attributes and generic children; only
            // children named itemName go through read.
            ReadElementInto(owner, null, name =>
            {
                if (name != itemName)
                    return false;
                CustomizationElement item = read();
                // A null or incompatible item is still consumed, so the read moves past it, but it
                // is not added.
                if (item != null && item.IsCompatible)
                    add(item);
                return true;
            });
        }

        /// <summary>The toolbars with their buttons, flyouts and controls.</summary>
        private void Read48_ToolbarRoot(bool isNullable, bool checkType, ToolbarCollection o)
        {
            // The parameterless Read49_Toolbar overload fits the no-argument function ReadList
            // expects.
            ReadList(o, "Toolbar", Read49_Toolbar, t => o.Add((Toolbar)t));
        }

        private Toolbar Read49_Toolbar(bool isNullable, bool checkType)
        {
            return ReadToolbarInto(new Toolbar());
        }

        /// <summary>A toolbar or tool panel: its aliases and its buttons, flyouts and controls.</summary>
        private T ReadToolbarInto<T>(T o) where T : Toolbar
        {
            ReadElementInto(o, null, name =>
            {
                CustomizationElement item = null;
                switch (name)
                {
                    case "Alias":
                        // Each Alias child adds its text content to the aliases.
                        o.Aliases.Add(Reader.ReadElementString());
                        return true;
                    case "ToolbarButton":
                        item = new ToolbarButton();
                        ReadElementInto(item, null, null);
                        break;
                    case "ToolbarFlyout":
                        item = new ToolbarFlyout();
                        ReadElementInto(item, null, null);
                        break;
                    case "ToolbarControl":
                        ToolbarControl control = new ToolbarControl();
                        // A callback that rejects every name gives a control the same generic
                        // child handling as no callback.
                        ReadElementInto(control, null, child => false);
                        item = control;
                        break;
                    default:
                        return false;
                }
                // Every case that reaches here has assigned item, since other names returned
                // earlier; only compatible items are kept.
                if (item.IsCompatible)
                    o.ToolbarItems.Add((ToolbarItemBase)item);
                return true;
            });
            return o;
        }

        private Toolbar Read49_Toolbar()
        {
            return Read49_Toolbar(false, true);
        }

        /// <summary>A ribbon item: its attributes and strings, and the ribbon items (and rows) it holds.</summary>
        private T ReadRibbonContainer<T>(T o, RibbonItemCollection items, MenuGroup menugroup, Func<string, bool> child) where T : RibbonItem
        {
            ReadElementInto(o, null, name =>
            {
                if (child != null && child(name))
                    return true;
                // Alias text is added through the public Aliases property only when FindMember
                // finds no writable member of that name, that is, when Aliases is a get-only
                // property.
                if (name == "Alias" && FindMember(o.GetType(), "Aliases") == null)
                {
                    AliasCollection aliases = (AliasCollection)o.GetType().GetProperty("Aliases").GetValue(o, null);
                    aliases.Add(Reader.ReadElementString());
                    return true;
                }
                // A null items collection means the container holds no nested ribbon items, so
                // other names fall to the generic handling.
                if (items == null)
                    return false;
                // Read_RibbonItem chooses a reader by the child's name. A null result sends the
                // child to generic handling; an incompatible item is consumed but not added.
                RibbonItem item = Read_RibbonItem(name, false, true, menugroup);
                if (item == null)
                    return false;
                if (item.IsCompatible)
                    items.Add(item);
                return true;
            });
            return o;
        }

        private RibbonPanelSource Read_RibbonPanelSource(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            RibbonPanelSource o = new RibbonPanelSource();
            return ReadRibbonContainer(o, o.Items, menugroup, name =>
            {
                if (name != "DialogBoxLauncher")
                    return false;
                RibbonDialogBoxLauncher launcher = new RibbonDialogBoxLauncher();
                ReadElementInto(launcher, null, null);
                // The launcher is stored by reflection into mDialogBoxLauncher; FindMember also
                // searches non-public fields.
                SetMember(o, "mDialogBoxLauncher", launcher);
                return true;
            });
        }

        private RibbonRow Read_RibbonRow(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            RibbonRow o = new RibbonRow();
            return ReadRibbonContainer(o, o.Items, menugroup, null);
        }

        private RibbonSplitButton Read_RibbonSplitButton(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            RibbonSplitButton o = new RibbonSplitButton();
            return ReadRibbonContainer(o, o.Items, menugroup, null);
        }

        private RibbonDataBoundDropDown Read_RibbonDataBoundDropDown(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            // With no items collection, a drop-down's children get only the alias and generic
            // handling.
            return ReadRibbonContainer(new RibbonDataBoundDropDown(), null, menugroup, null);
        }

        private RibbonTabSelector Read_RibbonTabSelector(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            RibbonTabSelector o = new RibbonTabSelector();
            // Uses plain ReadElementInto with TabSelectorNames, so Tabs sets RibbonSelectorTabs
            // and there is no alias or nested-item handling.
            ReadElementInto(o, TabSelectorNames, null);
            return o;
        }

        private static readonly Dictionary<string, string> TabSelectorNames = new Dictionary<string, string> { { "Tabs", "RibbonSelectorTabs" } };

        private RibbonTabSource Read_RibbonTabSource(bool isNullable, bool checkType, MenuGroup menugroup)
        {
            RibbonTabSource o = new RibbonTabSource();
            // Items is null here, so only RibbonPanelSourceReference children reach the tab's
            // Items, and only when compatible.
            return ReadRibbonContainer(o, null, menugroup, name =>
            {
                if (name != "RibbonPanelSourceReference")
                    return false;
                RibbonPanelSourceReference reference = new RibbonPanelSourceReference();
                ReadElementInto(reference, null, null);
                if (reference.IsCompatible)
                    o.Items.Add(reference);
                return true;
            });
        }

        /// <summary>A menu with aliases and items of one kind (screen, image and tablet menus).</summary>
        private void ReadMenu(CustomizationElement menu, AliasCollection aliases, string itemName, Func<CustomizationElement> readItem, Action<CustomizationElement> add)
        {
            ReadElementInto(menu, null, name =>
            {
                if (name == "Alias")
                {
                    aliases.Add(Reader.ReadElementString());
                    return true;
                }
                if (name != itemName)
                    return false;
                CustomizationElement item = readItem();
                // readItem must not return null here, because IsCompatible is read without the
                // null check ReadList makes.
                if (item.IsCompatible)
                    add(item);
                return true;
            });
        }

        private CustomizationElement ReadPlain(CustomizationElement o)
        {
            // For elements with only attributes and generic children.
            ReadElementInto(o, null, null);
            return o;
        }

        private void Read55_ScreenMenuRoot(bool isNullable, bool checkType, ScreenMenuCollection o)
        {
            // Each screen menu collects its aliases and ScreenMenuItem children; ReadList then
            // keeps the menu only if it is compatible.
            ReadList(o, "ScreenMenu", () =>
            {
                ScreenMenu menu = new ScreenMenu();
                ReadMenu(menu, menu.Aliases, "ScreenMenuItem", () => ReadPlain(new ScreenMenuItem()), i => menu.ScreenMenuItems.Add((ScreenMenuItem)i));
                return menu;
            }, m => o.Add((ScreenMenu)m));
        }

        private void Read58_ImageMenuRoot(bool isNullable, bool checkType, ImageMenuCollection o)
        {
            ReadList(o, "ImageMenu", () =>
            {
                ImageMenu menu = new ImageMenu();
                ReadMenu(menu, menu.Aliases, "ImageMenuItem", () => ReadPlain(new ImageMenuItem()), i => menu.ImageMenuItems.Add((ImageMenuItem)i));
                return menu;
            }, m => o.Add((ImageMenu)m));
        }

        private void Read61_TabletMenuRoot(bool isNullable, bool checkType, TabletMenuCollection o)
        {
            ReadList(o, "TabletMenu", () =>
            {
                TabletMenu menu = new TabletMenu();
                // Tablet menu items are read through Read63_TabletMenuItem rather than ReadPlain.
                ReadMenu(menu, menu.Aliases, "TabletMenuItem", () => Read63_TabletMenuItem(false, true), i => menu.TabletMenuItems.Add((TabletMenuItem)i));
                return menu;
            }, m => o.Add((TabletMenu)m));
        }

        private PanelSet Read_PanelSet(bool isNullable, bool checkType)
        {
            PanelSet o = new PanelSet();
            ReadElementInto(o, null, name =>
            {
                if (name != "Panel")
                    return false;
                Panel panel = new Panel();
                // A panel reads its Alias texts and its PanelItemRef children; other names get the
                // generic handling.
                ReadElementInto(panel, null, child =>
                {
                    if (child == "Alias")
                    {
                        panel.Aliases.Add(Reader.ReadElementString());
                        return true;
                    }
                    if (child != "PanelItemRef")
                        return false;
                    // The writer writes the upper tool panel's reference, then the lower one's.
                    ToolPanelRef reference = new ToolPanelRef();
                    ReadElementInto(reference, PanelRefNames, null);
                    // The first PanelItemRef fills UpperPanel and the second fills LowerPanel; any
                    // further one replaces LowerPanel.
                    if (panel.UpperPanel == null)
                        panel.UpperPanel = reference;
                    else
                        panel.LowerPanel = reference;
                    return true;
                });
                // The panel is consumed either way, but it is added only when compatible.
                if (panel.IsCompatible)
                    o.Panels.Add(panel);
                return true;
            });
            return o;
        }

        private void Read_ToolPanelRoot(bool isNullable, bool checkType, ToolPanelCollection o)
        {
            // Tool panels use the toolbar reader, so they accept the same Alias, button, flyout
            // and control children.
            ReadList(o, "ToolPanel", () => ReadToolbarInto(new ToolPanel()), p => o.Add((ToolPanel)p));
        }

        private void Read_QuickPropertiesRoot(bool isNullable, bool checkType, ObjectTypeCollection o)
        {
            ReadList(o, "QuickObjectType", () => ReadObjectType(new ObjectType()), t => o.Add((ObjectType)t));
        }

        /// <summary>
        /// On a PanelItemRef, UID sets PanelReference instead of the default ElementID.
        /// </summary>
        private static readonly Dictionary<string, string> PanelRefNames = new Dictionary<string, string> { { "UID", "PanelReference" } };

        /// <summary>
        /// The SubtypeGUID attribute sets the GUID member.
        /// </summary>
        private static readonly Dictionary<string, string> ObjectTypeNames = new Dictionary<string, string> { { "SubtypeGUID", "GUID" } };
        /// <summary>
        /// Capitalized attribute names map to lower-case members, because FindMember matches names
        /// case-sensitively.
        /// </summary>
        private static readonly Dictionary<string, string> PropertyNames = new Dictionary<string, string>
        {
            { "Dispid", "dispid" }, { "Guid", "guid" }, { "CompareByGuid", "compareByGuid" }, { "CategoryId", "categoryId" },
        };

        /// <summary>A quick-properties object type: its class, name, properties (the marked ones) and subtypes.</summary>
        private ObjectType ReadObjectType(ObjectType o)
        {
            ReadElementInto(o, ObjectTypeNames, name =>
            {
                switch (name)
                {
                    case "QuickClassName":
                        SetMember(o, "ClassName", Reader.ReadElementString());
                        return true;
                    case "Name":
                        // The Name child is claimed here and stored in SerializedDisplayName; the
                        // generic handling would otherwise look for SerializedName.
                        SetMember(o, "SerializedDisplayName", Read11_XlateString(false, true));
                        return true;
                    case "QuickProperties":
                        // Properties are read into the collection returned by
                        // GetPropertyCollection.
                        ReadProperties(o.GetPropertyCollection());
                        return true;
                    case "Subtypes":
                        // The Subtypes element's own attributes go onto SubtypeList. Each
                        // QuickObjectType inside is read recursively, so subtypes can nest to any
                        // depth.
                        ReadElementInto(o.SubtypeList, null, child =>
                        {
                            if (child != "QuickObjectType")
                                return false;
                            // Subtypes are added without an IsCompatible check.
                            o.SubtypeList.Add((ObjectSubtype)ReadObjectType(new ObjectSubtype()));
                            return true;
                        });
                        return true;
                }
                return false;
            });
            return o;
        }

        private void ReadProperties(PropertyCollection list)
        {
            // Properties and categories are added in file order with no compatibility filter. A
            // category's QuickProperties child recurses into its PropertyList, so categories can
            // nest.
            ReadElementInto(list, null, name =>
            {
                if (name == "QuickObjectProperty")
                {
                    ObjectProperty property = new ObjectProperty();
                    ReadElementInto(property, PropertyNames, null);
                    list.Add(property);
                    return true;
                }
                if (name == "QuickObjectPropertyCategory")
                {
                    ObjectPropertyCategory category = new ObjectPropertyCategory();
                    ReadElementInto(category, PropertyNames, child =>
                    {
                        if (child != "QuickProperties")
                            return false;
                        ReadProperties(category.PropertyList);
                        return true;
                    });
                    list.Add(category);
                    return true;
                }
                return false;
            });
        }
    }
}
