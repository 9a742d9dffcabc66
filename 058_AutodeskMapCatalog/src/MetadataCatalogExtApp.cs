/*
 * Registers an AutoCAD extension that hosts a metadata viewer control inside a floating palette
 * set and exposes commands to show it, to show it with a selection, and to edit metadata options.
 * Initialize builds the palette set and viewer once and stores them in static fields, which the
 * command methods and Terminate then share. If the viewer cannot be built, the palette set still
 * exists but the viewer stays null, so both viewer commands report a creation failure instead of
 * showing anything. The viewer is initialized lazily on the first successful showing, not when it
 * is created.
 */
using System;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices;

using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata;

using Autodesk.Map.Catalog.Resource;

using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Map.Catalog
{
	public class MetadataCatalogExtApp : IExtensionApplication
	{
        /// <summary>
        /// Shared by every command. It is null before Initialize and after Terminate.
        /// </summary>
        static PaletteSet _ps = null;
        static MetadataViewer _viewer = null;
        /// <summary>
        /// Stays true until InitializeMetadataViewer succeeds, so a failed first showing is retried
        /// on the next command.
        /// </summary>
        static bool bFirstShowing = true;

        #region IExtensionApplication Members

        public virtual unsafe void Initialize()
        {
            string szModuleName = new string(MetadataCatalogCfg.sz_ACAP_NAME);

            if (!Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.IsModuleLoaded(szModuleName))
            {
                Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.LoadModule(szModuleName, true, true);
                // The flag is set only when this call actually loaded the module. It stays false
                // if the module was already loaded beforehand, so Terminate unloads only what this
                // extension loaded.
                MetadataCatalogCfg.m_bUnconditionalLoading = Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.IsModuleLoaded(szModuleName);

                if (MetadataCatalogCfg.m_bUnconditionalLoading)
                    Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.LoadModule(szModuleName, true, false);
            }

            // Guards against building a second palette set if Initialize runs again while the
            // first still exists.
            if (_ps == null)
            {
                Guid guid = new Guid(0xf050f94f, 0x5e3a, 0x44f8, 0xa7, 0x7a, 0x42, 0x1d, 0x95, 0x7f, 0x04, 0x2e);
                _ps = new PaletteSet("_MAPMETADATAVIEWER", guid);
                _ps.Style = PaletteSetStyles.ShowPropertiesMenu | PaletteSetStyles.ShowAutoHideButton | PaletteSetStyles.ShowCloseButton | PaletteSetStyles.Snappable | PaletteSetStyles.UsePaletteNameAsTitleForSingle;
                _ps.Size = new Size(830, 450);
                _ps.MinimumSize = new Size(830, 450);
                _ps.DockEnabled = DockSides.None;

                System.Exception exp = null;
                try
                {
                    _viewer = new MetadataViewer();
                    _ps.Add(ResourceMgr.Instance.GetString("MetadataViewer.PaletteSet.Name"), _viewer);

                    // The viewer receives palette state changes only when it was added
                    // successfully, because a throw before this line skips the subscription.
                    _ps.StateChanged += new PaletteSetStateEventHandler(_viewer.PaletteSetStateEventHandler);
                }
                catch (System.Exception exception)
                {
                    exp = exception;

                    // On failure the half-built viewer is disposed and nulled, while _ps is kept.
                    // The commands check _viewer for null to detect this state.
                    if (_viewer != null)
                    {
                        _viewer.Dispose();
                        _viewer = null;
                    }

                    MetadataViewerUtils.ReportManagedException(exp);
                }
            }
        }

        public virtual unsafe void Terminate()
        {
            if (_ps != null)
            {
                // The palette set is disposed before the viewer it hosts.
                _ps.Dispose();
                _ps = null;
            }

            if (_viewer != null)
            {
                _viewer.Dispose();
                _viewer = null;
            }

            if(MetadataCatalogCfg.m_bUnconditionalLoading)
                Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.UnloadModule(new string(MetadataCatalogCfg.sz_ACAP_NAME), false);
        }

        [CommandMethod("MAPMETADATAVIEWER")]
        public static void MapMetadataViewerCmd()
        {
            using (WaitCursor wait = new WaitCursor())
            {
                // The command does nothing when the palette is already visible, and it only
                // reports an error when creation failed in Initialize.
                if (_ps == null || _viewer == null)
                {
                    MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadataViewer.CreationFailure"));
                }
                else if (!_ps.Visible)
                {
                    ShowMetadataPaletteSet();
                }
            }
        }

        [CommandMethod("+MAPMETADATAVIEWER")]
        public static void MapMetadataViewerPlusCmd()
        {
            using (WaitCursor wait = new WaitCursor())
            {
                if (_ps == null || _viewer == null)
                {
                    MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadataViewer.CreationFailure"));
                }
                else
                {
                    Editor ed = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor;
                    PromptResult feName, schemaName, tableName, layerName;
                    string featurename = null, schema = null, table = null;
                    string layer = null;

                    // The prompts are nested, so cancelling one skips the rest. For example, if
                    // feature and schema are entered and the table prompt is cancelled, then table
                    // and layer stay null, and SelectData is still called with those nulls.
                    feName = ed.GetString(ResourceMgr.Instance.GetString("MetadataCatalogExtApp.EnterFeatureNamePrompt"));
                    if (feName.Status == PromptStatus.OK)
                    {
                        featurename = feName.StringResult;

                        schemaName = ed.GetString(ResourceMgr.Instance.GetString("MetadataCatalogExtApp.EnterSchemaNamePrompt"));
                        if (schemaName.Status == PromptStatus.OK)
                        {
                            schema = schemaName.StringResult;

                            tableName = ed.GetString(ResourceMgr.Instance.GetString("MetadataCatalogExtApp.EnterTableNamePrompt"));
                            if (tableName.Status == PromptStatus.OK)
                            {
                                table = tableName.StringResult;

                                layerName = ed.GetString(ResourceMgr.Instance.GetString("MetadataCatalogExtApp.EnterLayerNamePrompt"));
                                if (layerName.Status == PromptStatus.OK)
                                {
                                    layer = layerName.StringResult;
                                }
                            }
                        }
                    }
                    // The palette is shown before SelectData runs. If the first-time viewer
                    // initialization fails here, the palette stays hidden, but SelectData still
                    // runs.
                    if (!_ps.Visible)
                    {
                        ShowMetadataPaletteSet();
                    }
                    _viewer.SelectData(featurename, schema, table, layer);
                }
            }
        }

        [CommandMethod("MAPMETADATAOPTIONS")]
        public static void MapMetadataOptionsCmd()
        {
            MetadataService service = MetadataService.Instance;
            try
            {
                // The options editor is created only after the service initializes. The using
                // block disposes the modal form once it closes.
                if (service.Initialize(false))
                {
                    using (Form options = service.CreateMetadataOptionsEditor())
                    {
                        options.ShowDialog();
                    }
                }
                else
                {
                    MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadtaViewer.MetadataServiceInitializationFail"));
                }
            }
            catch (System.Exception ex)
            {
                // Exceptions from initialization or from the dialog are reported rather than
                // propagated to AutoCAD.
                MetadataViewerUtils.ReportManagedException(ex);
            }

        }

        /// <summary>
        /// Returns the shared palette set, which is null before Initialize and after Terminate.
        /// </summary>
        public static PaletteSet PaletteSet
        {
            get
            {
                return _ps;
            }
        }

        private static void ShowMetadataPaletteSet()
        {
            if (bFirstShowing)
            {
                // Both callers already ensure _viewer is not null. The palette is made visible
                // only if the viewer initializes successfully.
                if (_viewer == null || _viewer.InitializeMetadataViewer())
                {
                    _ps.Visible = true;
                    //We must provide this workaround until the PaletteSet is fixed.
                    // The PaletteSet size is always defaulted to the first time the palette is defined.
                    if (_ps.Dock != DockSides.None)
                    {
                        // The palette is undocked and then resized up and back down by one pixel
                        // before being set to its fixed 830 by 450 size, so the first showing uses
                        // that size rather than a remembered one.
                        _ps.Dock = DockSides.None;
                        Size sTemp = _ps.Size;
                        _ps.Size = new Size(sTemp.Width + 1, sTemp.Height + 1);
                        _ps.Size = new Size(sTemp.Width - 1, sTemp.Height - 1);

                        _ps.Size = new Size(830, 450);
                    }
                    bFirstShowing = false;
                }
            }
            else
            {
                // Later showings skip initialization and also unroll the palette in case it was
                // left rolled up.
                _ps.Visible = true;
                _ps.RolledUp = false;
            }
        }

        #endregion
    }



}
