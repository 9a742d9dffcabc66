using System;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.Customization;
using Xunit;

// The file jobs of the customization model: a file is opened, a command, a toolbar, a menu and a
// workspace are changed, the file is saved (a .cui as a package, a .cuix in place) and opened again.
public class CustomizationFileTests : IDisposable
{
    static readonly string Samples = Path.Combine(Path.GetDirectoryName(typeof(CustomizationFileTests).Assembly.Location), "..", "samples");
    readonly string dir = Path.Combine(Path.GetTempPath(), "cui-" + Guid.NewGuid().ToString("N"));

    public CustomizationFileTests() { Directory.CreateDirectory(dir); }

    public void Dispose() { Directory.Delete(dir, true); }

    string Copy(string sample)
    {
        string file = Path.Combine(dir, sample);
        File.Copy(Path.Combine(Samples, sample), file);
        return file;
    }

    static MenuMacro Macro(CustomizationSection cs, string id)
    {
        return cs.MenuGroup.MacroGroups.Cast<MacroGroup>().SelectMany(g => g.MenuMacros.Cast<MenuMacro>()).Single(m => m.ElementID == id);
    }

    /// <summary>Changes the line command, renames the toolbar and adds a circle button, adds a menu
    /// item and docks the workspace's toolbar at the top.</summary>
    static void Change(CustomizationSection cs)
    {
        Macro(cs, "ID_Line").macro.Command = "^C^C_pline";
        Toolbar toolbar = cs.MenuGroup.Toolbars[0];
        toolbar.Name = "Drawing";
        new ToolbarButton(Macro(cs, "ID_Circle").ElementID, "Circle", toolbar, -1);
        PopMenu menu = cs.MenuGroup.PopMenus[0];
        new PopMenuItem(Macro(cs, "ID_Circle"), "Circle &again", menu, -1);
        cs.Workspaces[0].WorkspaceToolbars[0].ToolbarOrient = ToolbarOrient.top;
    }

    static void AssertChanged(CustomizationSection cs, params string[] buttons)
    {
        Assert.Equal("^C^C_pline", Macro(cs, "ID_Line").macro.Command);
        Toolbar toolbar = cs.MenuGroup.Toolbars[0];
        Assert.Equal("Drawing", toolbar.Name);
        Assert.Equal(buttons, toolbar.ToolbarItems.Cast<ToolbarButton>().Select(b => b.Name));
        Assert.Equal("ID_Circle", ((ToolbarButton)toolbar.ToolbarItems[buttons.Length - 1]).MacroID);
        PopMenuItem item = (PopMenuItem)cs.MenuGroup.PopMenus[0].PopMenuItems[2];
        Assert.Equal("Circle &again", item.Name);
        Assert.Equal("ID_Circle", item.MacroID);
        Workspace ws = cs.Workspaces[0];
        Assert.Equal("Drafting", ws.Name);
        Assert.Equal(ToolbarOrient.top, ws.WorkspaceToolbars[0].ToolbarOrient);
        Assert.Equal(toolbar.ElementID, ws.WorkspaceToolbars[0].ToolbarId);
    }

    [Fact]
    public void ACuiFileIsChangedAndSavedAsAPackage()
    {
        CustomizationSection cs = new CustomizationSection(Copy("sample.cui"));
        Assert.Equal("SAMPLE", cs.MenuGroupName);
        Assert.Equal("Creates straight line segments", Macro(cs, "ID_Line").macro.HelpString);
        Change(cs);
        string saved = Path.Combine(dir, "saved.cuix");
        Assert.True(cs.SaveAs(saved));
        CustomizationSection back = new CustomizationSection(saved);
        AssertChanged(back, "Line", "Circle");
        // The quick properties of lines come back with their two properties.
        ObjectType line = back.MenuGroup.QuickPropertiesObjectTypes.FindWithName("AcDbLine");
        Assert.Equal(new[] { "Layer", "Length" }, line.PropCollection.Cast<ObjectPropertyBase>().Select(p => p.Name));
    }

    [Fact]
    public void APackageIsChangedAndSavedInPlace()
    {
        string file = Copy("sample.cuix");
        CustomizationSection cs = new CustomizationSection(file);
        Change(cs);
        Assert.True(cs.Save());
        AssertChanged(new CustomizationSection(file), "Line", "Circle", "Circle");
    }

    [Fact]
    public void ElementsOfANewerReleaseAreLeftOutWhenAFileIsRead()
    {
        string file = Copy("sample.cui");
        File.WriteAllText(file, File.ReadAllText(file).Replace(
            "<Name xlate=\"true\" UID=\"XLS_0003\">Circle</Name>",
            "<Revision MajorVersion=\"99\" MinorVersion=\"0\" UserVersion=\"0\" /><Name xlate=\"true\" UID=\"XLS_0003\">Circle</Name>"));
        CustomizationSection cs = new CustomizationSection(file);
        Assert.Null(cs.LookupElement("ID_Circle"));
        Assert.NotNull(cs.LookupElement("ID_Line"));
    }

    [Fact]
    public void ALegacyMenuSourceIsConvertedThroughTheMenuParser()
    {
        CustomizationSection cs = new CustomizationSection(Copy("sample.mnu"));
        Assert.Equal("LEGACY", cs.MenuGroupName);
        Assert.Equal(Path.Combine(dir, "sample.cuix"), cs.CUIFileName);
        PopMenu file = cs.MenuGroup.PopMenus[0];
        Assert.Equal("&File", file.Name);
        Assert.Equal(new[] { "&New", "&Open...", null, "E&xit" },
            file.PopMenuItems.Cast<PopMenuItemBase>().Select(i => (i as PopMenuItem)?.Name));
        Toolbar draw = cs.MenuGroup.Toolbars[0];
        Assert.Equal("Draw", draw.Name);
        Assert.Equal(3, draw.ToolbarItems.Count);
        Assert.Equal("^C^C_circle", ((ToolbarButton)draw.ToolbarItems[2]).MenuMacroReference.macro.Command);
        Assert.Equal("^C^C_new", cs.MenuGroup.Accelerators[0].MenuMacroReference.macro.Command);
        // [CONTROL+"N"] gives the keys a CTRL+N shortcut has.
        MenuAccelerator newKeys = cs.MenuGroup.Accelerators[0];
        Assert.Equal(new MenuAccelerator((MenuMacro)null, "CTRL+N", cs.MenuGroup).AcceleratorShortcutKey, newKeys.AcceleratorShortcutKey);
        // Untagged items keep a command each, untagged toolbars and flyouts a UID each, also in the
        // file saved and read again: a workspace made to show toolbar More shows More.
        Toolbar more = cs.MenuGroup.Toolbars[2];
        new WorkspaceToolbar(new Workspace(cs, "Review"), more);
        AssertUntaggedItems(cs);
        Assert.True(cs.Save());
        AssertUntaggedItems(new CustomizationSection(cs.CUIFileName));
    }

    /// <summary>Two legacy menus held at once (the editor's main file and a file to transfer from), their untagged
    /// items on the same lines: each untagged toolbar and command has a UID of its own, so a transfer does not
    /// take the target's element of that UID for the source's.</summary>
    [Fact]
    public void UntaggedItemsOfTwoLegacyMenusHaveUidsOfTheirOwn()
    {
        string other = Path.Combine(dir, "other.mnu");
        File.WriteAllText(other, File.ReadAllText(Path.Combine(Samples, "sample.mnu")).Replace("***MENUGROUP=LEGACY", "***MENUGROUP=OTHER"));
        CustomizationSection[] files = { new CustomizationSection(Copy("sample.mnu")), new CustomizationSection(other) };
        string[][] toolbars = files.Select(cs => cs.MenuGroup.Toolbars.Cast<Toolbar>().Skip(1).Select(t => t.ElementID).ToArray()).ToArray();
        string[][] commands = files.Select(cs => cs.MenuGroup.PopMenus[1].PopMenuItems.OfType<PopMenuItem>().Select(i => i.MenuMacroReference.ElementID).ToArray()).ToArray();
        Assert.Equal(2, toolbars[0].Length);
        Assert.Empty(toolbars[0].Intersect(toolbars[1]));
        Assert.Equal(3, commands[0].Length);
        Assert.Empty(commands[0].Intersect(commands[1]));
    }

    static void AssertUntaggedItems(CustomizationSection cs)
    {
        PopMenuItemCollection draw = cs.MenuGroup.PopMenus[1].PopMenuItems;
        Assert.Equal(new[] { "^C^C_line", "^C^C_polygon", "^C^C_ellipse" },
            draw.OfType<PopMenuItem>().Select(i => i.MenuMacroReference.macro.Command));
        Assert.Equal("&Arc", cs.getPopMenu(((PopMenuRef)draw[3]).MenuReference).Name);
        Assert.Equal("^C^C_snap", cs.MenuGroup.Accelerators[1].MenuMacroReference.macro.Command);
        Workspace review = cs.Workspaces[cs.Workspaces.IndexOfWorkspaceName("Review")];
        Assert.Equal("More", cs.getToolbar(review.WorkspaceToolbars[0].ToolbarId).Name);
        Toolbar[] untagged = { cs.MenuGroup.Toolbars[1], cs.MenuGroup.Toolbars[2] };
        Assert.All(untagged.Select(t => t.ToolbarItems[0]), f => Assert.Same(f, cs.LookupElement(f.ElementID)));
    }

    /// <summary>A shortcut key is checked against the keyboard's key names (scan codes and names of
    /// the host's keyboard) before the model takes it; a reserved one is refused.</summary>
    [Fact]
    public void AShortcutKeyIsChangedThroughTheModelAndSaved()
    {
        string file = Copy("sample.cuix");
        CustomizationSection cs = new CustomizationSection(file);
        MenuAccelerator accelerator = new MenuAccelerator(Macro(cs, "ID_Line"), "CTRL+L", cs.MenuGroup);
        accelerator.AcceleratorShortcutKey = "CTRL+PAGE DOWN";
        Assert.Throws<ArgumentOutOfRangeException>(() => accelerator.AcceleratorShortcutKey = "CTRL+F4");
        Assert.Throws<ArgumentOutOfRangeException>(() => accelerator.AcceleratorShortcutKey = "HOME");
        accelerator.AcceleratorShortcutKey = "CTRL+SHIFT+NUMPAD7";
        Assert.True(cs.Save());
        // Shown with the modifiers' resource text (their names here) and the key's name.
        Assert.Equal("JT_Key_Ctrl_Shift+NUMPAD7", accelerator.AcceleratorShortcutKey);
        Assert.Equal(accelerator.AcceleratorShortcutKey, new CustomizationSection(file).MenuGroup.Accelerators[0].AcceleratorShortcutKey);
    }

    /// <summary>A menu group whose display name comes before its name keeps that display name.</summary>
    [Fact]
    public void AMenuGroupDisplayNameBeforeItsNameIsKept()
    {
        string file = Path.Combine(dir, "sample.cui");
        File.WriteAllText(file, File.ReadAllText(Path.Combine(Samples, "sample.cui")).Replace(
            "<MenuGroup Name=\"SAMPLE\">", "<MenuGroup DisplayName=\"Sample menus\" Name=\"SAMPLE\">"));
        CustomizationSection cs = new CustomizationSection(file);
        Assert.Equal("SAMPLE", cs.MenuGroup.Name);
        Assert.Equal("Sample menus", cs.MenuGroup.DisplayName);
    }

    /// <summary>A legacy menu source's File pull-down gives its items the File type, and a "/"
    /// mnemonic marks the label's first matching letter.</summary>
    [Fact]
    public void ALegacyFileMenuGivesItsTypeAndSlashMnemonicsToItsItems()
    {
        string file = Path.Combine(dir, "file.mnu");
        File.WriteAllText(file, "***MENUGROUP=TYPED\n\n***POP1\n**FILE\nID_MnFile    [File]\nID_New       [/NNew]^C^C_new\n");
        CustomizationSection cs = new CustomizationSection(file);
        PopMenuItem item = (PopMenuItem)cs.MenuGroup.PopMenus[0].PopMenuItems[0];
        Assert.Equal("&New", item.Name);
        Assert.Equal(MacroType.File, item.MenuMacroReference.macro.type);
    }

    /// <summary>A menu copied over from another file, as a transfer does, replaces the menu whose name
    /// differs from it only in case.</summary>
    [Fact]
    public void AMenuNamedInOtherCaseReplacesTheMenu()
    {
        CustomizationSection cs = new CustomizationSection(Copy("sample.cui"));
        string other = Path.Combine(dir, "other.cui");
        File.WriteAllText(other, File.ReadAllText(Path.Combine(Samples, "sample.cui")).Replace(">&amp;Draw<", ">&amp;DRAW<"));
        ContainerCloneAction action = ContainerCloneAction.Replace;
        PopMenu menu = cs.MenuGroup.PopMenus.Clone(new CustomizationSection(other).MenuGroup.PopMenus[0], null, ref action);
        Assert.Same(cs.MenuGroup.PopMenus[0], menu);
        Assert.Equal("&DRAW", menu.Name);
    }
}
