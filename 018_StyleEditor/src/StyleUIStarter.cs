/*
 * Drives the AutoCAD style editor palette and keeps the style ribbon in step with it, through one
 * shared instance reached by Instance(). Handlers from both the palette and the ribbon end in
 * Apply(layer, callback), which takes a layer definition and one of two native callbacks: the
 * palette's own, or the one kept for the ribbon. The palette set, the editor and the native
 * pointers live in fields of that instance, so each handler sees what earlier calls stored.
 * Closing, whether by Cancel or by CloseStyleDialog, releases the dialog context before hiding the
 * palette.
 */
using System;
using Autodesk.Gis.UI.StyleEditor;
using Autodesk.Spatial.Studio.UI.StyleEditor;
using Autodesk.Gis.ObjectModels.LayerDefinition;
using Autodesk.Spatial.Studio.Fdo;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Geometry;

using System.Windows.Forms;
using System.Drawing;

using System.IO;               //Directory


// For MapGuide Object Model &  MGStudio feature class wrapper objects
using Autodesk.Spatial.Studio.UI;

using Autodesk.Gis.StylePreview;
using Autodesk.Gis.Utility;
using Autodesk.Gis.UI.ExpressionEditor;

using Autodesk.MapGuide.Studio.Feature;

using Autodesk.Gis.ObjectModels.GwsLayerSource;
using Autodesk.Gis.ObjectModels.LayerSource;
using Autodesk.Gis.ObjectModels.SelectionManager;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;

using Autodesk.Gis;
using Autodesk.Gis.Options;

internal partial class StyleUIStarter
{
    private static StyleUIStarter m_sUiStarter = null; // Single StyleUIStarter object

    PaletteSet m_pallete = null;
    StyleEditor m_stylEdit = null;

    /// <summary>
    /// Both callbacks use the same interface. Apply uses the first for edits made in the palette
    /// and the second for edits made from the style ribbon.
    /// </summary>
    unsafe private ISetLDFXMLObject* m_pCallback = null;
    unsafe private ISetLDFXMLObject* m_pCallbackForStyleRibbon = null;

    unsafe private IGWSLayerSourceSession* m_pSession = null;    
    
    private long m_selectedGisElementId;

    GridLayerStyleEditor m_gridStyleEditor = null;
    unsafe private ISetLDFXMLObject* m_pGridLayerCallback = null;


    //Color Selection Dielog's callback. this call back is called when <Select ...> button clicked.
    unsafe private IColorSelection* m_pCSCallback = null;

    //Modify Scale Threshold's call back. This callback is called when <Modify Scale Threshold> button is clicked by user.
    unsafe private IModifyScaleThresholds* m_pSTCallback = null;

    // Palett's Keepfocus backup and restore during ComboBox items open and close. ComboBox Open event make paletteset's keepfocus true . 
    // but comboBox Close event (escape key don't call mouse button event). this variable can held origianl paletteset's keepfocus early value.
    bool m_bPaletteKeepFocusBackup = false;

    unsafe ScaleChangeReactUtil* m_pScaleChangedEventReactor = null;

    /// <summary>Gets the single StyleUIStarter object.</summary>
    /// <returns>The shared instance.</returns>
    public static StyleUIStarter Instance()
    {
        // Created on the first call and reused by every later one, so static handlers such as
        // OnSymbolDefChanged reach the same fields as the palette handlers.
        if (m_sUiStarter == null)
        {  
            m_sUiStarter = new StyleUIStarter();
        }
        return m_sUiStarter;  //return m_sUiStarter instance
    }

    unsafe public static void OnSymbolDefChanged(Object sender, EventArgs args)
    {
        // The flag stays true while the layer is applied and the editor is updated, and is cleared
        // before the regen.
        StyleRibbonInfoAccessor.IsChangeFromRibbon = true;

        LayerDefinition layerDef = StyleRibbonInfoAccessor.CurrentLayerDef;
        if (null != layerDef)
        {
            Instance().Apply(layerDef, Instance().m_pCallbackForStyleRibbon);
        }
        // This check is separate from the one above because a layer can be current while no editor
        // exists yet. The editor gets the result of Clone rather than the ribbon's own object.
        if (null != layerDef && null != Instance().m_stylEdit)
        {
            Instance().m_stylEdit.Layer = layerDef.Clone() as LayerDefinition;
        }

        StyleRibbonInfoAccessor.IsChangeFromRibbon = false;
        // Regen redraws the active document so the applied style shows.
        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.Regen();
    }

    public void ResetGwsLayerSourceSession()
    {
        // A zero pointer is handed to FdoUtil in place of a session.
        IntPtr pSession = new IntPtr((int)0);
        Autodesk.Spatial.Studio.Fdo.FdoUtil.SetGwsLayerSourceSession(pSession);
    }

    unsafe public void ResetGridDialogContext(void* pGisGrid)
    {
        GisGridAccessor pGisGridAccessor = new GisGridAccessor(m_gridStyleEditor.GisGrid.GetInternalObject());
    }

    public void ComboboxDropDown(Object source, EventArgs args)
    {
        PaletteSet paletteSet = m_pallete;
        if (null != paletteSet)
        {
            // Saves KeepFocus, then forces it true while the list is open. ComboboxDropDownClose
            // puts the saved value back, so it relies on this handler having run first; otherwise
            // it restores the default false.
            m_bPaletteKeepFocusBackup = paletteSet.KeepFocus;
            m_pallete.KeepFocus = true;
        }
    }

    public void ComboboxDropDownClose(Object source, EventArgs args)
    {
        PaletteSet paletteSet = m_pallete;
        if (null != paletteSet)
        {
            paletteSet.KeepFocus = m_bPaletteKeepFocusBackup;
        }
    }

    unsafe public void Apply(Object source, EventArgs args)
    {
        // Palette path: applies the editor's current layer with the palette callback. m_stylEdit
        // must be set before this handler fires.
        Apply(m_stylEdit.Layer, m_pCallback);
    }

    unsafe public void Apply_LaunchedFromRibbon(Object source, EventArgs args)
    {
        LayerDefinition layerDef = StyleRibbonInfoAccessor.CurrentLayerDef;
        if (null != layerDef)
        {
            // Ribbon path: uses the ribbon's current layer and the ribbon callback. It does
            // nothing when no layer is current.
            Apply(layerDef, m_pCallbackForStyleRibbon);
        }
    }

    public void CancelButtonClicked(Object source, EventArgs args)
    {
        if (null != m_pallete && m_pallete.Visible == true)
        {
            // The context is released before the palette is hidden. Nothing happens when the
            // palette is missing or already hidden.
            ReleaseDialogContext();
            m_pallete.Visible = false;
        }
    }

    unsafe public void UpdateStyleRibbonByScale(double scale)
    {
        // Passes the new scale straight to the ribbon accessor.
        StyleRibbonInfoAccessor.NotifyCurrentScaleChanged(scale);
    }

    public void UpdateTessellationRibbon()
    {
        RibbonAccessor.NotifySelectedLayerChanged();
    }

    #region Publically exposed functions
    public bool IsStyleDialogActive()
    {
        // True only when the palette exists and is visible.
        if (m_pallete != null && m_pallete.Visible == true)
        {
            return true;
        }
        else
        {
            return false;
        }
    }

    public void CloseStyleDialog()
    {
        // Same steps as CancelButtonClicked, for callers outside the palette.
        if (m_pallete != null && m_pallete.Visible == true)
        {
            ReleaseDialogContext();
            m_pallete.Visible = false;
        }
    }
    #endregion
}
