/*
 * Checks the helpers that set counts and enable buttons on contextual wall and slab tabs, based on
 * the pickfirst set of a sample drawing. Each test draws the sample and builds an active tab
 * holding one split button with the named command buttons. It then sets an implied selection by
 * handle, calls a drop-down or host-event handler, and reads the button's text and enabled state.
 */
using System;
using System.IO;
using System.Linq;
using Autodesk.Aec.UI.Ribbon;
using Autodesk.Aec.UI.Ribbon.Data;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;
using CadHost;
using Xunit;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

// The sample drawing (made with the architecture stand-in's AECOBJECT command): walls 100 (2 body
// modifiers, 1 sweep, 2 plan modifiers), 101 (2 body modifiers, 4 sweeps, a component override) and
// 102 (3 body modifiers); slab edge styles 103 (soffit with profile 100) and 104 (fascia without a
// profile); slabs 105 (edges: none, 104) and 106 (edges 104, 103). The ribbon calls the helpers with
// the pickfirst set as its selection.
public class RibbonTests
{
    /// <summary>
    /// Read once for the class; every Drawing call replays it.
    /// </summary>
    static readonly string Sample = File.ReadAllText(Path.Combine(Path.GetDirectoryName(typeof(RibbonTests).Assembly.Location), "samples", "Drawing.txt"));

    /// <summary>Draws the sample and makes a tab holding a split button with these sub-buttons active.</summary>
    static RibbonTab Drawing(string tabId, string splitId, params string[] buttonIds)
    {
        // No plug-ins are loaded; the helpers under test are called directly.
        Host.Run(new string[0], new StringReader(Sample), new StringWriter());
        RibbonSplitButton split = new RibbonSplitButton { Id = splitId };
        foreach (string id in buttonIds)
            split.Items.Add(new RibbonCommandButton { Id = id });
        RibbonPanelSource source = new RibbonPanelSource();
        source.Items.Add(split);
        RibbonTab tab = new RibbonTab { Id = tabId };
        tab.Panels.Add(new RibbonPanel { Source = source });
        // Made the active tab. The wall handlers below get a null sender, yet they still reach
        // these buttons.
        RibbonServices.RibbonPaletteSet.RibbonControl.ActiveTab = tab;
        return tab;
    }

    static void Select(params long[] handles)
    {
        Database db = Application.DocumentManager.MdiActiveDocument.Database;
        // Handles are the sample's hex values. They become object ids in the active drawing and
        // are set as the pickfirst set the helpers read.
        Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(handles.Select(h => db.GetObjectId(false, new Handle(h), 0)).ToArray());
    }

    [Fact]
    public void BodyModifierCountIsShownWhenEverySelectedWallAgreesElseTheButtonIsDisabled()
    {
        RibbonItem count = Drawing("AECID_ContextualWallTab", WallProps.WallBodyModifierSplitBtnId, "AECID_BODYMODIFIER").FindItem("AECID_BODYMODIFIER");
        Select(0x100, 0x101);
        // Walls 100 and 101 both have two body modifiers, so the count is shown and the button is
        // enabled.
        new WallProps().WallBodyModifierSplitBtn_DropDownOpened(null, EventArgs.Empty);
        Assert.Equal("WallBodyModifierCountString 2", count.Text);
        Assert.True(count.IsEnabled);

        Select(0x100, 0x101, 0x102);
        new WallProps().WallBodyModifierSplitBtn_DropDownOpened(null, EventArgs.Empty);
        Assert.Equal("WallBodyModifierCountString 2", count.Text);
        // Wall 102 has three, so the walls disagree and the button is disabled, while its text
        // still reads 2.
        Assert.False(count.IsEnabled);

        Select(0x102, 0x105);
        new WallProps().WallBodyModifierSplitBtn_DropDownOpened(null, EventArgs.Empty);
        // A slab in the selection also leaves it disabled.
        Assert.False(count.IsEnabled);
    }

    [Fact]
    public void SweepAndPlanModifierCountsAreThoseOfTheFirstSelectedObject()
    {
        RibbonTab tab = Drawing("AECID_ContextualWallTab", WallProps.WallSweepSplitBtnId, "AECID_WallSweepsEdit");
        Select(0x101, 0x100);
        new WallProps().WallSweepSplitBtn_DropDownOpened(null, EventArgs.Empty);
        // Wall 101 is first and has four sweeps; wall 100's single sweep is ignored.
        Assert.Equal("WallSweepCountString 4", tab.FindItem("AECID_WallSweepsEdit").Text);
        Select(0x105, 0x100);
        new WallProps().WallSweepSplitBtn_DropDownOpened(null, EventArgs.Empty);
        // With a slab first the count is 0, even though wall 100 follows.
        Assert.Equal("WallSweepCountString 0", tab.FindItem("AECID_WallSweepsEdit").Text);
    }

    [Fact]
    public void OverrideRemovalIsEnabledWhileAnyWallOfTheDrawingHasAnOverride()
    {
        RibbonTab tab = Drawing("AECID_ContextualWallTab", WallProps.WallCleanUpEIPSplitBtnId, "AECID_WallCleanupOverrideRemove", "AECID_WallCleanupOverrideRemoveAll");
        // No selection is set here. Wall 101's component override is enough to enable both items.
        new WallProps().WallCleanUpEIPSplitBtn_DropDownOpened(null, EventArgs.Empty);
        Assert.True(tab.FindItem("AECID_WallCleanupOverrideRemove").IsEnabled && tab.FindItem("AECID_WallCleanupOverrideRemoveAll").IsEnabled);

        Database db = Application.DocumentManager.MdiActiveDocument.Database;
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            // Erasing wall 101 removes the drawing's only override, so both items turn off.
            tr.GetObject(db.GetObjectId(false, new Handle(0x101), 0), OpenMode.ForWrite).Erase();
            tr.Commit();
        }
        new WallProps().WallCleanUpEIPSplitBtn_DropDownOpened(null, EventArgs.Empty);
        Assert.False(tab.FindItem("AECID_WallCleanupOverrideRemove").IsEnabled || tab.FindItem("AECID_WallCleanupOverrideRemoveAll").IsEnabled);
    }

    [Fact]
    public void EditProfileInPlaceNeedsOneSlabWithAnEdgeStyleWhoseFasciaOrSoffitHasAProfile()
    {
        RibbonTab tab = Drawing("AECID_Contextual_SlabTab", "AECID_SlabSplit", SlabEdgeEditProfileInPlace.SlabEditProfileInPlaceBtn);
        RibbonItem button = tab.FindItem(SlabEdgeEditProfileInPlace.SlabEditProfileInPlaceBtn);
        Select(0x106);
        // Slab 106 uses edge styles 104 and 103, and the soffit of 103 has a profile, so the
        // button is enabled.
        SlabEdgeEditProfileInPlace.SlabBaseEditProfileInPlaceCmdBtn_HostEvent(tab, EventArgs.Empty);
        Assert.True(button.IsEnabled);
        Select(0x105);
        SlabEdgeEditProfileInPlace.SlabBaseEditProfileInPlaceCmdBtn_HostEvent(tab, EventArgs.Empty);
        // Slab 105 only uses edge style 104, whose fascia has no profile.
        Assert.False(button.IsEnabled);
        Select(0x106, 0x105);
        // Forced on first, so the false that follows shows the handler disabling it for a two-slab
        // selection.
        button.IsEnabled = true;
        SlabEdgeEditProfileInPlace.SlabBaseEditProfileInPlaceCmdBtn_HostEvent(tab, EventArgs.Empty);
        Assert.False(button.IsEnabled);

        // On the roof slab tab the roof slab button is the one updated; another tab is left alone.
        tab.Id = "AECID_Contextual_RoofSlabTab";
        Select(0x106);
        SlabEdgeEditProfileInPlace.SlabBaseEditProfileInPlaceCmdBtn_HostEvent(tab, EventArgs.Empty);
        // Still false although 106 qualifies, because on the roof slab tab this button is not the
        // one updated.
        Assert.False(button.IsEnabled);
        tab.Id = "AECID_ContextualWallTab";
        SlabEdgeEditProfileInPlace.SlabBaseEditProfileInPlaceCmdBtn_HostEvent(tab, EventArgs.Empty);
        // On the wall tab nothing is changed, so the false from before stays.
        Assert.False(button.IsEnabled);
    }

    [Fact]
    public void SelectionVariesOnlyWithObjectsOfDifferentClassesAndDisplayRepresentationsAreFoundByName()
    {
        Drawing("AECID_ContextualWallTab", "AECID_Split");
        Select(0x100, 0x101);
        Assert.False(AecRibbonUtils.IsMultipleVaryingObjects());
        Select(0x100, 0x106);
        // A wall and a slab differ in class, while two walls or a single object do not vary.
        Assert.True(AecRibbonUtils.IsMultipleVaryingObjects());
        Select(0x106);
        Assert.False(AecRibbonUtils.IsMultipleVaryingObjects());

        Assert.False(AecRibbonUtils.GetDispRepId("Plan").IsNull);
        // The sample has a representation named Plan but none named Elevation.
        Assert.True(AecRibbonUtils.GetDispRepId("Elevation").IsNull);
    }

    [Fact]
    public void ARibbonMacroRunsItsCommandWithTheOtherWordsAnsweringItsPrompts()
    {
        Drawing("AECID_ContextualWallTab", "AECID_Split");
        Database db = Application.DocumentManager.MdiActiveDocument.Database;
        // _POINT runs and 7,8 answers its point prompt.
        AecRibbonUtils.SendStringToExecute("_POINT 7,8 ", true, true, false, true, "Panel");
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            BlockTableRecord modelSpace = (BlockTableRecord)tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForRead);
            DBPoint point = modelSpace.Cast<ObjectId>().Select(id => tr.GetObject(id, OpenMode.ForRead)).OfType<DBPoint>().Single();
            // The only point in model space sits at the typed coordinates with z 0.
            Assert.Equal("(7,8,0)", point.Position.ToString());
        }
    }
}
