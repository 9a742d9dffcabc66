/*
 * Shows a catalog of resources in two tree views and renders the selected resource's metadata in
 * an embedded browser. The first tree holds the current drawing's map-session storage and the
 * second holds folder storages that the user registers. Storages raise connect, disconnect and
 * resource add/remove/modify events. The On* handlers pass these to the UI thread through cached
 * delegates, and the *Internal methods keep tree nodes and the path-keyed _resourceNodeDictionary
 * in step. Focusing a tree or running a command reads _currentSelectedNode, and paired
 * ExecuteCommand/UpdateCommand methods act on it or set Enabled and Checked. Metadata is shown as
 * raw XML, as indented text, or through an XSL stylesheet picked in a combo box.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Xsl;

using Autodesk.AutoCAD.Windows ;
using QuadatorApp = Autodesk.AutoCAD.ApplicationServices;
using QuadatorRnt = Autodesk.AutoCAD.Runtime ;
using QuadatorDb = Autodesk.AutoCAD.DatabaseServices ;

using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common;
using Autodesk.Map.Metadata.Common.Commands;
using Autodesk.Map.Metadata.Common.UI;
using Autodesk.Map.Metadata.Common.Xml;
using Autodesk.Map.Metadata.Dialog;
using Autodesk.Map.Catalog.Resource.Utility;

namespace Autodesk.Map.Catalog
{
    public partial class MetadataViewer : UserControl
    {
        /// <summary>
        /// Source of the active standard and profile, the editors, and the routines that create,
        /// clone, encode and store metadata. Nearly every method dereferences it without a null
        /// check, so it must be set before any tree or command event fires.
        /// </summary>
        private MetadataService _metadataService;

        /// <summary>
        /// Creates storages from descriptors and persists the registered folder list through
        /// SaveConfiguration after a folder shortcut is added or removed.
        /// </summary>
        private ResourceStorageManager _resourceStorageManager;

        /// <summary>
        /// Descriptor node for local folder storages. Its Descriptor.RegisteredStorageSet is the
        /// persisted list of folder shortcuts. FolderConnectExecuteCommand does nothing while this
        /// is null.
        /// </summary>
        private ResourceStorageDescriptorTreeNode _localNode;

        private ResourceStorageDescriptorTreeNode _currentDrawingNode;

        /// <summary>
        /// Root node of the map-session storage in _tvCurrentProject.
        /// ResourceStorageConnectedInternal sets it and ResourceStorageToBeDisconnectedInternal
        /// clears it, so null means no drawing storage is connected. Several methods copy it into a
        /// local before testing it.
        /// </summary>
        private ResourceStorageTreeNode _currentProjectNode;

        /// <summary>
        /// Map-session storage that PaletteSetStateEventHandler connects when the palette starts
        /// showing and disconnects otherwise. QuadatorDocumentBecameCurrent reconnects it when no
        /// project node exists.
        /// </summary>
        private IResourceStorage _mapSessionResourceStorage;

        private ResourceStorageTreeNode _dataServiceNode;

        /// <summary>
        /// Currently selected node in catalog object
        /// </summary>
        private TreeNode _currentSelectedNode;

        /// <summary>
        /// Holds the commands whose enabled and checked state UpdateCommands refreshes after
        /// anything that can change the selection or the stored metadata.
        /// </summary>
        private CommandManager _commandManager;

        private XslCompiledTransform _xslTransformer;

        /// <summary>
        /// Maps a resource identifier's FullPath to its tree node, for storage roots and for every
        /// added resource. Event handlers, ExpanPath and SelectPath find nodes only through this
        /// map. Lookups that use the indexer throw KeyNotFoundException for a path that was never
        /// registered.
        /// </summary>
        private IDictionary<string, ResourceTreeNode> _resourceNodeDictionary;

        /// <summary>
        /// _priorMetadataUrl and _currentMetadataUrl let MoreMetadataUpdateCommand detect that the
        /// browser has moved on. MoreMetadataExecuteCommand sets both to the same URL,
        /// UpdateMetadataBrowser changes only the current one, and any difference unchecks the
        /// more-metadata command.
        /// </summary>
        private string _priorMetadataUrl;

        private string _currentMetadataUrl;

        /// <summary>
        /// The public entry points SelectData, PaletteSetStateEventHandler and the document
        /// handlers return without effect while this is false. InitializeMember sets it false.
        /// </summary>
        private bool _bInitialized;

        /// <summary>
        /// Editor dialog reused across edits. It is set to null when the standard changes or when
        /// ShowDialog throws, so the next edit builds a fresh one from _metadataService.
        /// </summary>
        private MetadataEditor _currentEditor;

        unsafe private MetadataViewerEventHandler* _pEventReactor;

        #region settings
        // Show unavailable feature class
        private bool _showUnavailableResource;

        #endregion

        //  when OnCloseValidate it is called
        private bool _needShowMetadataViewer;

        /// <summary>
        /// User-chosen splitter distance of _scLeftSide. It is restored when a collapsed section is
        /// reopened. A collapsed upper section sits at 22, and a collapsed lower section sits at
        /// Height - 25.
        /// </summary>
        private int _normalSplitterDistance;
        /// <summary>
        /// True while code moves a splitter itself, so that _scLeftSide_SplitterMoved does not
        /// record the programmatic position as the user's normal distance.
        /// </summary>
        private bool _internalSplitterMove;
        /// <summary>
        /// _isExpandedDWG and _isExpandedFolder pick which glyph each title-bar label paints. The
        /// label-click handlers set them and then invalidate both labels.
        /// </summary>
        private bool _isExpandedDWG;
        private bool _isExpandedFolder;
        private bool _isShowImportMetadataInfo;
        /// <summary>
        /// Last size the user gave the editor through ResizeEnd. Size.Empty means no resize has
        /// happened yet, so the editor opens at 500 by 850.
        /// </summary>
        private Size _metadataEditorSize;
        // Whether to refresh resource tree
        private bool _bNeedRefreshResourceTree;

        /// <summary>
        /// Cached delegates to the *Internal methods, built once in InitializeMember. The On*
        /// handlers use them as Control.Invoke targets when a storage event arrives on a thread
        /// other than the UI thread.
        /// </summary>
        private ResourceStorageEventHandler _resourceStorageConnectedDelegate;
        private ResourceStorageEventHandler _resourceStorageToBeDisconnectedDelegate;
        private ResourceEventHandler _resourceToBeAddedDelegate;
        private ResourceEventHandler _resourceAddedDelegate;
        private ResourceEventHandler _resourceToBeRemovedDelegate;
        private ResourceEventHandler _resourceRemovedDelegate;
        private ResourceEventHandler _resourceToBeModifiedDelegate;
        private ResourceEventHandler _resourceModifiedDelegate;

        /// <summary>
        /// Initializes a new instance of the MetadataViewer class
        /// </summary>
        public MetadataViewer()
        {
            // The flag is set only after every step succeeds. If InitializeComponent or
            // InitializeMember throws, the finally block disposes the base control so the partly
            // built child controls are released, and the exception still propagates.
            bool constructed = false;
            try
            {
                InitializeComponent();

                InitializeMember();

                // InitializeComponent adds the metadata and summary panels directly to this
                // control. Adding them to a tab page's Controls reparents them, and docking them
                // Fill makes each one occupy its page.
                _tlpMetadata.Dock = DockStyle.Fill;
                _tlpSummary.Dock = DockStyle.Fill;
                _tpMetadataPage.Controls.Add(_tlpMetadata);
                _tpSummaryPage.Controls.Add(_tlpSummary);
                _tlpMain.Dock = DockStyle.Fill;

                // The learn-more link stays hidden. Its click handler is still wired and builds a
                // help file path from the module location.
                _tsllLearnMore.Visible = false;
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    base.Dispose(true);
                }
            }
        }

        #region Public method

        /// <summary>
        /// Handle the PaletteSetStateEventHandler.
        /// Occurs when the state of the parent PaletteSet changes. 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void PaletteSetStateEventHandler(object sender, PaletteSetStateEventArgs e)
        {
            //when the State is PaletteSetState.ShowBegin,reconnect the default resource storage.
            //otherwise,disconnect the default resource storage.
            if (_bInitialized)
            {
                // Only ShowBegin connects; every other palette state disconnects. Each call first
                // checks the current state, so a repeated event for the same state does nothing.
                if (e.NewState == StateEventIndex.ShowBegin)
                {
                    if (_mapSessionResourceStorage.State == ResourceStorageState.Disconnected)
                    {
                        _mapSessionResourceStorage.Connect();
                    }
                }
                else
                {
                    if (_mapSessionResourceStorage.State == ResourceStorageState.Connected)
                    {
                        _mapSessionResourceStorage.Disconnect();
                    }
                }
            }
        }

        /// <summary>
        /// Selects a resource in the AutoCAD Metadata Explorer's Current Drawing content tree.
        /// </summary>
        /// <param name="fsName">The name of a feature source.</param>
        /// <param name="schemaName">The name of a schema.</param>
        /// <param name="className">The name of a class.</param>
        /// <param name="layerName">The name of a layer.</param>
        public void SelectData(string fsName, string schemaName, string className, string layerName)
        {
            // Before initialization the request is dropped silently instead of being queued.
            if (!_bInitialized)
                return;

            string[] layerStructure;

            // The project node is read once into a local for both null checks. A null project node
            // or a node without a Source means no drawing is connected, and nothing is selected.
            ResourceStorageTreeNode projectNodeCache = _currentProjectNode;

            if (projectNodeCache != null &&
                projectNodeCache.Source != null)
            {
                // Dispatch on which names are given. If feature source, schema and layer are all
                // empty, the target is the map root or an unclassified class. If a layer is given,
                // the target is a layer path. Otherwise the target is a feature-class path.
                if (String.IsNullOrEmpty(fsName) &&
                    String.IsNullOrEmpty(schemaName) &&
                    String.IsNullOrEmpty(layerName)
                    )
                {
                    // With every argument empty, the map-session root node itself becomes the
                    // selection.
                    if (String.IsNullOrEmpty(className))
                    {
                        // Select map
                        _tvCurrentProject.SelectedNode = _currentProjectNode;
                    }
                    else
                    {
                        // Select Unclassified Feature
                        ResourceURI wmsURI = _currentProjectNode.Source.Identifer;
                        // Builds a URI under OBJECTCLASSES that keeps the project's protocol, host
                        // and local path, so the key matches how the storage registered that
                        // folder in _resourceNodeDictionary.
                        string wmsObjectPath = ConstantValue.OBJECTCLASSES;
                        ResourceURI wmsUnclassifiedURI = new ResourceURI(wmsURI.Protocol, wmsURI.Host, wmsObjectPath, wmsURI.LocalPath);
                        // SelectPath only finds nodes already in _resourceNodeDictionary, so the
                        // parent folder is expanded first. Expanding runs
                        // _resourceTreeView_BeforeExpand, which initializes the resource so that
                        // its children can appear.
                        this.ExpanPath(wmsUnclassifiedURI.FullPath, this._tvCurrentProject);

                        // For className "Roads" the selected key is OBJECTCLASSES + "/Roads" under
                        // the same host and local path.
                        wmsObjectPath = wmsObjectPath + "/" + className;
                        ResourceURI wmsComponentURI = new ResourceURI(wmsURI.Protocol, wmsURI.Host, wmsObjectPath, wmsURI.LocalPath);

                        this.SelectPath(wmsComponentURI.FullPath, this._tvCurrentProject);

                    }
                }
                else
                {
                    // A layer name takes precedence. Feature source, schema and class are ignored
                    // whenever a layer name is present.
                    if (String.IsNullOrEmpty(layerName))
                    {
                        this.SelectFeatureClass(fsName, schemaName, className);
                    }
                    else
                    {
                        // Walks the slash-separated layer path under MAPSRESOURCES and expands
                        // every prefix in turn. For "Group/Roads" it expands MAPSRESOURCES, then
                        // MAPSRESOURCES/Group, then MAPSRESOURCES/Group/Roads, and finally selects
                        // that last path.
                        ResourceURI wmsURI = _currentProjectNode.Source.Identifer;
                        string wmsObjectPath = ConstantValue.MAPSRESOURCES;
                        ResourceURI sourceURI = new ResourceURI(wmsURI.Protocol, wmsURI.Host, wmsObjectPath, wmsURI.LocalPath);
                        this.ExpanPath(sourceURI.FullPath, this._tvCurrentProject);
                        layerStructure = layerName.Split('/');
                        foreach (string name in layerStructure)
                        {
                            wmsObjectPath = wmsObjectPath + "/" + name;
                            sourceURI = new ResourceURI(wmsURI.Protocol, wmsURI.Host, wmsObjectPath, wmsURI.LocalPath);
                            this.ExpanPath(sourceURI.FullPath, this._tvCurrentProject);
                        }

                        // sourceURI still holds the full layer path from the final loop pass.
                        this.SelectPath(sourceURI.FullPath, this._tvCurrentProject);
                    }
                }
            }
        }

        /// <summary>
        /// Respond to the AutoCAD DocumentDestroyed event.
        /// </summary>
        public void QuadatorDocumentDestroyed()
        {
            // Hides a visible palette and remembers that it did so. QuadatorDocumentBecameCurrent
            // shows the palette again once another drawing becomes current.
            if (_bInitialized && MetadataCatalogExtApp.PaletteSet.Visible) {
                _needShowMetadataViewer = true;
                MetadataCatalogExtApp.PaletteSet.Visible = false;
            }
        }

        /// <summary>
        /// Respond to the AutoCAD DocumentBecameCurrent event.
        /// </summary>
        /// <param name="pDb">The new database's handle.</param>
        unsafe public void QuadatorDocumentBecameCurrent(AcDbDatabase* pDb)
        {
            // Ignored until initialized. Otherwise it disconnects the previous drawing's storage,
            // reconnects the map session for the new drawing, and restores the palette if it was
            // hidden.
            if (_bInitialized)
            {
                //when current dwg changed, disconnect the map session storage of the previous drawing.
                ResourceStorageTreeNode projectNodeCache = _currentProjectNode;
                if (projectNodeCache != null)
                {
                    // The storage is disconnected only when connected, so a storage that is
                    // already down is left alone.
                    IResourceStorage projectStorage = projectNodeCache.Storage;
                    if (projectStorage.State == ResourceStorageState.Connected)
                    {
                        projectStorage.Disconnect();
                    }
                }

                // The field is reread instead of the local copy. When the Disconnect above reaches
                // ResourceStorageToBeDisconnectedInternal for a MapSession storage, that method
                // nulls the field. If the field is still set, no reconnect happens.
                if (_currentProjectNode == null)
                {
                    // Connect the map session storage for the current drawing.
                    _mapSessionResourceStorage.Connect();
                }

                // Show the palette again if it was hidden when the previous drawing was destroyed.
                if (_needShowMetadataViewer)
                {
                    // The flag is cleared before showing, so a later document switch does not
                    // reopen a palette the user has closed.
                    _needShowMetadataViewer = false;
                    MetadataCatalogExtApp.PaletteSet.Visible = true;
                }
            }

        }

        /// <summary>
        /// Respond to the AutoCAD DocumentToBeDestroyed event.
        /// </summary>
        /// <param name="pDb">The database's handle.</param>
        unsafe public void QuadatorDocumentToBeDestroyed(AcDbDatabase* pDb)
        {
            // Only disconnects here. The reconnect for whichever drawing becomes current next is
            // left to QuadatorDocumentBecameCurrent.
            if (_bInitialized)
            {
                //when current dwg destroying, disconnect the map session storage
                ResourceStorageTreeNode projectNodeCache = _currentProjectNode;
                if (projectNodeCache != null)
                {
                    IResourceStorage projectStorage = projectNodeCache.Storage;
                    // Disconnect the storage
                    if (projectStorage.State == ResourceStorageState.Connected)
                    {
                        projectStorage.Disconnect();
                    }
                }
            }
        }
        #endregion

        #region Delegate event handler

        private void OnResourceStorageConnected(object sender, ResourceStorageEventArgs e)
        {
            // Pattern shared by the On* handlers. When the event is raised off the UI thread,
            // Control.Invoke blocks until the UI thread has run the cached delegate. On the UI
            // thread, or if the delegate is null, the Internal method runs directly.
            if (this.InvokeRequired && _resourceStorageConnectedDelegate != null)
            {
                this.Invoke(_resourceStorageConnectedDelegate, new object[] { sender, e });
            }
            else
            {
                ResourceStorageConnectedInternal(sender, e);
            }
        }

        private void OnResourceStorageToBeDisconnected(object sender, ResourceStorageEventArgs e)
        {
            if (this.InvokeRequired && _resourceStorageToBeDisconnectedDelegate != null)
            {
                this.Invoke(_resourceStorageToBeDisconnectedDelegate, new object[] { sender, e });
            }
            else
            {
                ResourceStorageToBeDisconnectedInternal(sender, e);
            }
        }

        /// <summary>
        /// This handler only passes the event to the UI thread. Called on the UI thread it does
        /// nothing, and the Internal method it would reach has an empty body.
        /// </summary>
        private void OnResourceToBeAdded(object sender, ResourceEventArgs e)
        {
            if (this.InvokeRequired && _resourceToBeAddedDelegate != null)
            {
                this.Invoke(_resourceToBeAddedDelegate, new object[] { sender, e });
            }
        }

        private void OnResourceAdded(object sender, ResourceEventArgs e)
        {
            if (this.InvokeRequired && _resourceAddedDelegate != null)
            {
                this.Invoke(_resourceAddedDelegate, new object[] { sender, e });
            }
            else
            {
                ResourceAddedInternal(sender, e);
            }
        }

        private void OnResourceToBeRemoved(object sender, ResourceEventArgs e)
        {
            if (this.InvokeRequired && _resourceToBeRemovedDelegate != null)
            {
                this.Invoke(_resourceToBeRemovedDelegate, new object[] { sender, e });
            }
            else
            {
                ResourceToBeRemovedInternal(sender, e);
            }
        }

        /// <summary>
        /// Same pass-only shape as OnResourceToBeAdded. ResourceRemovedInternal is empty, and node
        /// removal already happened in ResourceToBeRemovedInternal.
        /// </summary>
        private void OnResourceRemoved(object sender, ResourceEventArgs e)
        {
            if (this.InvokeRequired && _resourceRemovedDelegate != null)
            {
                this.Invoke(_resourceRemovedDelegate, new object[] { sender, e });
            }
        }

        /// <summary>
        /// Pass-only. ResourceToBeModifiedInternal has no body, so no state changes before a
        /// modification.
        /// </summary>
        private void OnResourceToBeModified(object sender, ResourceEventArgs e)
        {
            if (this.InvokeRequired && _resourceToBeModifiedDelegate != null)
            {
                this.Invoke(_resourceToBeModifiedDelegate, new object[] { sender, e });
            }
        }

        private void OnResourceModified(object sender, ResourceEventArgs e)
        {
            if (this.InvokeRequired && _resourceModifiedDelegate != null)
            {
                // On the passed path the delegate reaches ResourceModifiedInternal directly, not
                // this method.
                object[] args = new object[] { sender, e };
                this.Invoke(_resourceModifiedDelegate, args);
            }
            else
            {
                // Refreshes the node first. The ReplaceResources check below then marks the tree
                // for a one-time refresh that _resourceTreeView_BeforeExpand performs on the next
                // DataServiceResource node the user expands.
                ResourceModifiedInternal(sender, e);

                //when the resource is imported to the DWG folder, update the folder structure
                if (e.Action == ResourceModifyAction.ReplaceResources)
                {
                    _bNeedRefreshResourceTree = true;
                }
            }
        }

        /// <summary>
        /// When resource storage is connected, the corresponding tree node is created.If this resource 
        /// storage can not be connected, its tree node is not created even if it is added before.
        /// </summary>
        /// <param name="sender">Event source</param>
        /// <param name="e">e.Storage is the connected resource storage.</param>
        private void ResourceStorageConnectedInternal(object sender, ResourceStorageEventArgs e)
        {
            // Clears the browser to the no-metadata page before the new storage's nodes are built.
            UpdateMetadataBrowser(null);//clear the metadatabrowser

            IResourceStorage storage = e.Storage;

            // Subscribes the storage's resource events. ResourceStorageToBeDisconnectedInternal
            // removes the same six handlers, and -= with a new delegate works because delegates
            // compare equal by target and method.
            storage.ResourceToBeAdded += new ResourceEventHandler(OnResourceToBeAdded);
            storage.ResourceAdded += new ResourceEventHandler(OnResourceAdded);
            storage.ResourceToBeRemoved += new ResourceEventHandler(OnResourceToBeRemoved);
            storage.ResourceRemoved += new ResourceEventHandler(OnResourceRemoved);
            storage.ResourceModified += new ResourceEventHandler(OnResourceModified);
            storage.ResourceToBeModified += new ResourceEventHandler(OnResourceToBeModified);

            ResourceStorageTreeNode node = null;
            // The storage type string picks the tree. "Local" storages go to the folder tree with
            // an icon from GetNodeImageIndex. "MapSession" goes to the drawing tree with image 0
            // and a localized label, and becomes _currentProjectNode. Any other type gets no node
            // and no dictionary entry.
            if (storage.Type.Equals("Local"))
            {
                node = new ResourceStorageTreeNode(storage);
                node.ImageIndex = this.GetNodeImageIndex(node);
                node.SelectedImageIndex = node.ImageIndex;
                node.Text = storage.RootResource.DisplayName;
                this._tvFolderShotcut.Nodes.Add(node);
            }
            else if (storage.Type.Equals("MapSession"))
            {
                // Only one map-session node is tracked. A second MapSession connection replaces
                // the _currentProjectNode reference, but the earlier tree node stays in the view.
                node = new ResourceStorageTreeNode(storage);
                node.ImageIndex = 0;
                node.SelectedImageIndex = 0;
                node.Text = ResourceMgr.Instance.GetString("MetadataViewer.TreeView.MapRootNode.Text");
                this._tvCurrentProject.Nodes.Add(node);
                _currentProjectNode = node;
            }

            if (node != null)
            {
                // Registering the root path lets ResourceAddedInternal find it as the parent of
                // its first children. Reconnecting the same root replaces the stale entry instead
                // of throwing on a duplicate key.
                if (!_resourceNodeDictionary.ContainsKey(storage.RootResource.Identifer.FullPath))
                {
                    _resourceNodeDictionary.Add(storage.RootResource.Identifer.FullPath, node);
                }
                else
                {
                    _resourceNodeDictionary[storage.RootResource.Identifer.FullPath] = node;
                }

                // The placeholder child makes the tree draw an expand arrow without loading
                // anything. _resourceTreeView_BeforeExpand removes it and initializes the resource
                // on first expansion.
                if (storage.RootResource.HasChildren)
                {
                    node.Nodes.Add(node.DummyNode);
                }

                // Expanding right away runs BeforeExpand, which removes the placeholder and
                // initializes the root resource.
                node.Expand();
            }
        }

        private void ResourceStorageToBeDisconnectedInternal(object sender, ResourceStorageEventArgs e)
        {
            IResourceStorage storage = e.Storage;

            // Removes exactly the handlers that ResourceStorageConnectedInternal added, so a later
            // reconnect does not get two subscriptions of each.
            storage.ResourceToBeAdded -= new ResourceEventHandler(OnResourceToBeAdded);
            storage.ResourceAdded -= new ResourceEventHandler(OnResourceAdded);
            storage.ResourceToBeRemoved -= new ResourceEventHandler(OnResourceToBeRemoved);
            storage.ResourceRemoved -= new ResourceEventHandler(OnResourceRemoved);
            storage.ResourceModified -= new ResourceEventHandler(OnResourceModified);
            storage.ResourceToBeModified -= new ResourceEventHandler(OnResourceToBeModified);

            //after unregist metadata store event, the treenode needs be removed
            _resourceNodeDictionary[storage.RootResource.Identifer.FullPath].Remove();
            // The root node is removed from its tree and then unregistered. The indexer above
            // requires that ResourceStorageConnectedInternal registered this root, which happens
            // only for "Local" and "MapSession" storages.
            _resourceNodeDictionary.Remove(storage.RootResource.Identifer.FullPath);

            if (storage.Type.Equals("MapSession"))
            {
                // Clearing the project node here is what lets QuadatorDocumentBecameCurrent reconnect
                // the map session storage.
                _currentProjectNode = null;
            }
            // Any disconnect clears the selection, whichever tree held it, because the selected
            // node may have belonged to the removed subtree.
            _currentSelectedNode = null;
        }

        private void ResourceToBeAddedInternal(object sender, ResourceEventArgs e)
        {
        }

        private void ResourceAddedInternal(object sender, ResourceEventArgs e)
        {
            // The parent must already be registered under its FullPath. Storage roots are
            // registered at connect time, and each child is registered here as it arrives, so
            // additions must come parent-first.
            Resource.Resource resource = e.Source;
            Resource.Resource parentResource = resource.Parent as Resource.Resource;
            ResourceTreeNode pNode = _resourceNodeDictionary[parentResource.Identifer.FullPath];

            // New nodes get their icon from the resource type or the file extension. The selected
            // image is set to the same index so the icon does not change on selection.
            ResourceTreeNode node = new ResourceTreeNode(resource);
            node.ImageIndex = this.GetNodeImageIndex(node);
            node.SelectedImageIndex = node.ImageIndex;
            node.Text = resource.DisplayName;

            // remove dummy node
            pNode.Nodes.Add(node);
            // The real child is added before the placeholder is taken out, so the parent always
            // has at least one child and keeps its expanded state.
            if (pNode.Nodes.Contains(pNode.DummyNode))
            {
                pNode.Nodes.Remove(pNode.DummyNode);
            }

            // Re-adding a resource whose path is already known replaces the old node reference, so
            // later lookups reach the node that is in the tree.
            if (_resourceNodeDictionary.ContainsKey(resource.Identifer.FullPath))
            {
                _resourceNodeDictionary[resource.Identifer.FullPath] = node;
            }
            else
            {
                _resourceNodeDictionary.Add(resource.Identifer.FullPath, node);
            }

            // Children are loaded lazily. The placeholder stands in until the node is first
            // expanded.
            if (resource.HasChildren)
            {
                node.Nodes.Add(node.DummyNode);
            }
        }

        private void ResourceToBeRemovedInternal(object sender, ResourceEventArgs e)
        {
            Resource.Resource resource = e.Source;

            // The node leaves the tree before the resource is removed. Removing a selected node
            // can move the tree's selection.
            _resourceNodeDictionary[resource.Identifer.FullPath].Remove();
            // The current selection is taken from _tvCurrentProject after the removal.
            _currentSelectedNode = _tvCurrentProject.SelectedNode;
            _resourceNodeDictionary.Remove(resource.Identifer.FullPath);
        }

        private void ResourceRemovedInternal(object sender, ResourceEventArgs e)
        {
        }

        private void ResourceToBeModifiedInternal(object sender, ResourceEventArgs e)
        {
        }


        /// <summary>
        /// Refreshes the tree node of a modified resource and shows or hides it
        /// according to its availability.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ResourceModifiedInternal(object sender, ResourceEventArgs e)
        {
            Resource.Resource resource = e.Source;

            // The modified resource must be registered, or the indexer throws. Collapsing first
            // means its children are shown again only after the user re-expands the node.
            ResourceTreeNode node = _resourceNodeDictionary[resource.Identifer.FullPath];
            node.Collapse();

            //If this resource is a feature class resource, reset the IsInitialized status
            //the mapfile resources of this feature class will be refreshed.
            if (resource.Type == ResourceType.FeatureClassResource)
            {
                // Clearing IsInitialized makes the next BeforeExpand call Initialize again on this
                // feature class.
                if (resource.IsInitialized)
                {
                    resource.IsInitialized = false;
                }
            }

            // may refresh with RefreshResource, well, updating index may be better.
            resource.Storage.RefreshResource(resource.Identifer);

            // If the refresh left no child nodes but the resource reports children, the
            // placeholder is restored so the node can still be expanded.
            if (node.Nodes.Count == 0)
            {
                if (resource.HasChildren)
                {
                    node.Nodes.Add(node.DummyNode);
                }
            }

            // The display name is recomputed because the modification may have renamed the
            // resource.
            node.Text = resource.DisplayName;

            //when the parent resource of one class resource is available or not, this class resource should be displayed or not
            Resource.Resource parentResource = (Resource.Resource)resource.Parent;
            // Handles visibility. A parent keeps hidden children in InvisibleNodes, keyed by
            // FullPath. A root resource has no parent, so it is never hidden.
            if (parentResource != null)
            {
                ResourceTreeNode parentNode = _resourceNodeDictionary[parentResource.Identifer.FullPath];

                // An available resource that was hidden is detached from InvisibleNodes and
                // appended to its parent. It goes to the end of the list, not back to its old
                // position.
                if (resource.IsAvailable)
                {
                    if (parentNode.InvisibleNodes.ContainsKey(resource.Identifer.FullPath))
                    {
                        parentNode.InvisibleNodes.Remove(resource.Identifer.FullPath);
                        parentNode.Nodes.Add(node);
                    }
                }
                else
                {
                    // With "show all" on, unavailable resources are shown as well, so a hidden
                    // node is reattached the same way.
                    if (_showUnavailableResource)
                    {
                        if (parentNode.InvisibleNodes.ContainsKey(resource.Identifer.FullPath))
                        {
                            parentNode.InvisibleNodes.Remove(resource.Identifer.FullPath);
                            parentNode.Nodes.Add(node);
                        }
                    }
                    else
                    {
                        // With "show all" off, the node is recorded as hidden and detached. If it
                        // was already recorded, only the stored reference is replaced, because the
                        // node is not in Nodes and a second Add would throw.
                        if (parentNode.InvisibleNodes.ContainsKey(resource.Identifer.FullPath))
                        {
                            parentNode.InvisibleNodes[resource.Identifer.FullPath] = node;
                        }
                        else
                        {
                            parentNode.InvisibleNodes.Add(resource.Identifer.FullPath, node);
                            parentNode.Nodes.Remove(node);
                        }
                    }

                }
            }

        }

        /// <summary>
        /// handle the MetadataStandardChanged event of MetadataService.
        /// When a new metadata standard is selected in MetadataConfigurationEditor, this method
        /// will been called to reset the displayed ui.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnMetadataStandardChanged(object sender, EventArgs e)
        {
            //set the current editor null, so the new metadataeditor is created when edit.
            _currentEditor = null;

            //if the metadata's structure is base on configuration file,need reset initialized status.
            _metadataService.Handler.ResetInitialized();

            //rebuild the stylesheetlist
            _tscbbStylesheet.Items.Clear();
            // Rebuilds the combo box. Profile stylesheets come first, followed by two fixed
            // entries, XML and then Text. UpdateMetadataBrowser finds these by position, at Count
            // - 2 and Count - 1, so nothing may be appended after them.
            if (_metadataService.CurrentProfile.MetadataStylesheetSet != null &&
                _metadataService.CurrentProfile.MetadataStylesheetSet.MetadataStylesheet != null)
            {
                _tscbbStylesheet.Items.AddRange(_metadataService.CurrentProfile.MetadataStylesheetSet.MetadataStylesheet.ToArray());
            }

            // Both keys use the "MeatdataViewer" spelling, which must match the resource names
            // exactly.
            _tscbbStylesheet.Items.Add(ResourceMgr.Instance.GetString("MeatdataViewer.Stylesheet.XMLStyle"));

            _tscbbStylesheet.Items.Add(ResourceMgr.Instance.GetString("MeatdataViewer.Stylesheet.TextStyle"));
            // The first stylesheet is the default when any exists. Setting SelectedIndex raises
            // SelectedIndexChanged, which renders the browser again for the selected node.
            if (_metadataService.CurrentProfile.MetadataStylesheetSet != null &&
                _metadataService.CurrentProfile.MetadataStylesheetSet.MetadataStylesheet != null &&
                _metadataService.CurrentProfile.MetadataStylesheetSet.MetadataStylesheet.Count > 0)
            {
                _tscbbStylesheet.SelectedIndex = 0;

            }
            else
            {
                // With three stylesheets the list is style, style, style, XML, Text, and Text is
                // index 4. With none, Count is 2, so index 1 is Text.
                _tscbbStylesheet.SelectedIndex = _tscbbStylesheet.Items.Count - 1; // select Text style
            }

            // The template drop-down follows the new profile's template set.
            UpdateCreateFromTemplateMenu();
            //update the browser with metadata of currently selected resource
            Metadata.Metadata metadata = CreateFirstMetadataBrowser();
            // CreateFirstMetadataBrowser may create and store metadata for a resource that had
            // none. The browser then shows the new standard's rendering.
            UpdateMetadataBrowser(metadata);//all caching metadata will be lost with this update
        }

        /// <summary>
        /// Initializes member
        /// </summary>
        private void InitializeMember()
        {
            // Puts every piece of shared state at its starting value. It runs from the constructor
            // right after InitializeComponent, which it needs because it reads
            // _scLeftSide.SplitterDistance.
            _localNode = null;
            _currentDrawingNode = null;
            _currentProjectNode = null;
            _mapSessionResourceStorage = null;
            _dataServiceNode = null;
            _currentSelectedNode = null;
            _commandManager = null;
            _xslTransformer = null;
            _bInitialized = false;
            // settings
            _showUnavailableResource = true;

            _internalSplitterMove = false;
            // The designer's split is the normal one until the user moves it (Mono raises no SplitterMoved for it).
            _normalSplitterDistance = _scLeftSide.SplitterDistance;
            _isExpandedDWG = true;
            _isExpandedFolder = true;
            _isShowImportMetadataInfo = true;

            _metadataEditorSize = Size.Empty;

            _priorMetadataUrl = string.Empty;
            _currentMetadataUrl = string.Empty;

            // The dictionary starts empty. Storage connect events fill it.
            _resourceNodeDictionary = new Dictionary<string, ResourceTreeNode>();

            // The delegates are built once so each Control.Invoke call reuses the same instance.
            _resourceStorageConnectedDelegate = new ResourceStorageEventHandler(ResourceStorageConnectedInternal);
            _resourceStorageToBeDisconnectedDelegate = new ResourceStorageEventHandler(ResourceStorageToBeDisconnectedInternal);
            _resourceToBeAddedDelegate = new ResourceEventHandler(ResourceToBeAddedInternal);
            _resourceAddedDelegate = new ResourceEventHandler(ResourceAddedInternal);
            _resourceToBeRemovedDelegate = new ResourceEventHandler(ResourceToBeRemovedInternal);
            _resourceRemovedDelegate = new ResourceEventHandler(ResourceRemovedInternal);
            _resourceToBeModifiedDelegate = new ResourceEventHandler(ResourceToBeModifiedInternal);
            _resourceModifiedDelegate = new ResourceEventHandler(ResourceModifiedInternal);
        }

        /// <summary>
        /// Create the "Create From Template" tool strip button drop-down items
        /// </summary>
        private void UpdateCreateFromTemplateMenu()
        {
            // Rebuilt each time the drop-down opens. Each old item's Click handler is detached
            // before the collection is cleared.
            ToolStripMenuItem tsmi;

            // remove event handler
            for (int i = 0; i < _cmsCreateFromTemplate.Items.Count; i++)
            {
                _cmsCreateFromTemplate.Items[i].Click -= new EventHandler(_ctsmiCreateFromTemplate_Click);
            }

            _cmsCreateFromTemplate.Items.Clear();

            // One item is created per template, and its Tag holds the template object that
            // _ctsmiCreateFromTemplate_Click reads back. An item is checked when its name equals
            // the set's Current name and the set is marked used. A null set or list leaves the
            // menu empty.
            if (_metadataService.CurrentProfile.MetadataTemplateSet != null &&
                _metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate != null)
            {
                string current = _metadataService.CurrentProfile.MetadataTemplateSet.Current;
                List<MetadataTemplate> metadataTemplateSet = _metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate;
                for (int i = 0; i < metadataTemplateSet.Count; i++)
                {
                    tsmi = new ToolStripMenuItem(metadataTemplateSet[i].Name);
                    tsmi.Tag = metadataTemplateSet[i];
                    if (metadataTemplateSet[i].Name.Equals(current) &&
                        _metadataService.CurrentProfile.MetadataTemplateSet.IsUsed)
                    {
                        tsmi.Checked = true;
                    }

                    tsmi.Click += new EventHandler(_ctsmiCreateFromTemplate_Click);

                    _cmsCreateFromTemplate.Items.Add(tsmi);
                }
            }
        }

        private int GetNodeImageIndex(TreeNode node)
        {
            // Only ResourceTreeNode instances have a source resource. Any other node gets index 7,
            // the image keyed "node_unknow.jpg" in the designer list.
            ResourceTreeNode resourceNode = node as ResourceTreeNode;
            if (resourceNode != null)
            {
                Resource.Resource resource = resourceNode.Source;
                // Indices refer to the designer's image keys: 2 "node_folder.jpg", 3
                // "node_connection.jpg", 4 "node_schema.jpg", 5 "node_featureclass.jpg", 8
                // "node_layer.jpg", 9 "node_map.jpg", 10 "Data_Table.ico". Types not listed fall
                // through to the extension lookup.
                switch (resource.Type)
                {
                    case ResourceType.ResourceStorageResource:
                        return 2;
                    case ResourceType.FeatureClassResource:
                        return 9;
                    case ResourceType.LayerResource:
                        return 8;
                    case ResourceType.MapsResources:
                        return 2;
                    case ResourceType.FeatureServer:
                        return 5;
                    case ResourceType.DataStoresResources:
                        return 10;
                    case ResourceType.ObjectClassResource:
                        return 5;
                    case ResourceType.MapFileSessionResource:
                        return 3;
                    case ResourceType.FeatureClassResources:
                        return 4;
                    case ResourceType.DataServiceResource:
                        return 2;
                    case ResourceType.DataServiceResources:
                        return 2;
                    case ResourceType.ObjectClassesResource:
                        return 2;
                    default:
                        break;
                }

                // Look for icons by extension
                string displayName = resource.DisplayName;
                // The extension starts at the first dot, not the last. "roads.v2.shp" gives
                // ".v2.shp" and the key "v2.shp", while "roads.shp" gives the key "shp".
                if (displayName.Contains("."))
                {
                    string fileExt = displayName.Substring(displayName.IndexOf("."));
                    if (fileExt.Length > 1)
                    {
                        string fileExtKey = fileExt.Substring(1).ToLower();
                        // System icons are fetched once per extension key and cached in the shared
                        // image list, so later nodes with the same key reuse the index.
                        if (!this._imageProvider.Images.ContainsKey(fileExtKey))
                        {
                            Icon icon = Util.GetIconFromExtension(fileExt, IconSize.SmallIcon);
                            if (icon != null)
                            {
                                this._imageProvider.Images.Add(fileExtKey, icon.ToBitmap());
                            }
                            else
                            {
                                // No system icon means the unknown image, and nothing is cached,
                                // so the next node with that extension asks again.
                                return 7;
                            }
                        }
                        // Keys are lower-cased, so ".SHP" and ".shp" share one cached image.
                        return this._imageProvider.Images.IndexOfKey(fileExtKey);
                    }
                }
            }

            // Reached for names without a dot, for a trailing lone dot such as "file.", and for
            // non-resource nodes.
            return 7;
        }

        /// <summary>
        /// Update metadata of the selected node
        /// </summary>
        /// <param name="metadata">Metadata</param>
        private void UpdateMetadataBrowser(Metadata.Metadata metadata)
        {
            // A null argument shows the localized no-metadata page. A non-null one is cloned and
            // then encoded, so the caller's object and the stored metadata stay unencoded.
            if (metadata != null)
            {
                MetadataStylesheet stylesheet;

                // Do standard encoding
                Metadata.Metadata newMetadata = _metadataService.CloneMetadata(metadata);
                // Encoding uses the active standard from _metadataService.
                _metadataService.Handler.EncodeMetadata(newMetadata, _metadataService.Standard);

                // Position Count - 2 is always the fixed XML entry that OnMetadataStandardChanged
                // appends, and Count - 1 is the Text entry.
                int iIndex = this._tscbbStylesheet.Items.Count - 2;
                if (_tscbbStylesheet.SelectedIndex == iIndex)
                {// XMl information
                    // GetTempFileName creates an empty file, which is deleted again; the ".xml"
                    // suffix makes a second name, so the browser treats it as XML.
                    string myString = Path.GetTempFileName();
                    File.Delete(myString);
                    myString += ".xml";
                    // The file receives the encoded XML unchanged, and the browser opens it
                    // through a file URI.
                    StreamWriter myWrite = new StreamWriter(myString);
                    myWrite.Write(newMetadata.Content.OuterXml);

                    myWrite.Flush();
                    myWrite.Close();
                    // Each render writes a new temporary file.
                    _metadataBrowser.Url = new Uri(myString);
                }
                else if (_tscbbStylesheet.SelectedIndex == this._tscbbStylesheet.Items.Count - 1)
                {// text information

                    StringBuilder sb = new StringBuilder();
                    // Renders nested elements as indented "name: value" lines, with display names
                    // looked up for the active standard.
                    ExportToText(newMetadata.Content, sb, 0, _metadataService.Standard);
                    // Newlines become <br> and every space becomes &nbsp;, so the indentation from
                    // ExportToText survives in HTML.
                    string srcText = System.Net.WebUtility.HtmlEncode(sb.ToString()).Replace(Environment.NewLine, "<br>");
                    // To support legacy browser, convert continuous space to html supported space
                    srcText = srcText.Replace(" ", "&nbsp;");
                    _metadataBrowser.DocumentText = srcText;
                }
                else
                {// view-by-style item
                    // Any index below Count - 2 is a profile stylesheet whose Path is relative to
                    // METADATA_CONFIGURATION_PATH.
                    stylesheet = _tscbbStylesheet.SelectedItem as MetadataStylesheet;
                    // A missing stylesheet file only pushes an error, and the browser keeps its
                    // previous page.
                    if (!File.Exists(MetadataConstants.METADATA_CONFIGURATION_PATH + stylesheet.Path))
                    {
                        MetadataViewerUtils.PushError(string.Format(ResourceMgr.Instance.GetString("MetadataViewer.StyleSheetCanNotFound"), (MetadataConstants.METADATA_CONFIGURATION_PATH + stylesheet.Path)));
                    }
                    else
                    {
                        // load XML
                        XmlDocument xmlDocument = new XmlDocument();
                        // A null resolver keeps LoadXml from fetching any external entity or DTD.
                        xmlDocument.XmlResolver = null;
                        string href = "type='text/xsl' href='" + MetadataConstants.METADATA_CONFIGURATION_PATH + stylesheet.Path + "'";
                        // The xml-stylesheet instruction goes before the root element, so the
                        // browser applies the XSL itself when it opens the saved file.
                        XmlProcessingInstruction stylesheetInstruction = xmlDocument.CreateProcessingInstruction("xml-stylesheet", href);
                        xmlDocument.LoadXml(newMetadata.Content.OuterXml);
                        xmlDocument.InsertBefore(stylesheetInstruction, xmlDocument.DocumentElement);
                        string tmpFileName = Path.GetTempFileName();
                        File.Delete(tmpFileName);
                        tmpFileName += ".xml";

                        // The file takes the same delete-then-append-".xml" naming as the XML
                        // branch.
                        xmlDocument.Save(tmpFileName);

                        _metadataBrowser.Url = new Uri(tmpFileName);
                    }
                }

                // The URL is recorded for MoreMetadataUpdateCommand's comparison. In the text
                // branch it is whatever the browser reports after DocumentText is set.
                if (_metadataBrowser.Url != null)
                {
                    _currentMetadataUrl = _metadataBrowser.Url.ToString();
                }
                else
                {
                    _currentMetadataUrl = string.Empty;
                }

            }
            else
            {
                // set empty page
                string message = ResourceMgr.Instance.GetString("MetadataViewer.NoMetadata");
                // The page is rebuilt from the localized message each time. The empty URL marks
                // that nothing is loaded.
                _metadataBrowser.DocumentText = "<HTML><HEAD></HEAD><BODY>" + message + "</BODY></HTML>";
                _currentMetadataUrl = "";
            }
        }

        /// <summary>
        /// Export the metadata according to the filter with an exsiting XML data source.
        /// </summary>
        /// <param name="resource">Source resource</param>
        /// <param name="exportPath">target path where store metadata file</param>
        /// <param name="filter">An ResourceExportFilter specifying export filter arguments</param>
        private void ExportMetadata(Resource.Resource resource, string exportPath, ResourceExportFilter filter)
        {
            // Resources load lazily, so Items is filled before any child is read.
            if (!resource.IsInitialized)
            {
                resource.Initialize();
            }

            Resource.Resource childResource;

            // In "selected only" mode just this resource is exported, with false as the last
            // argument.
            if (filter.IsExportSelected)
            {
                MetadataStorage storage = new MetadataStorage();
                resource.Storage.ExportMetadata(resource.Identifer, exportPath, storage, false);
            }
            else
            {
                int itemsCount;
                // Exports each direct child of the object-classes type, with true as the last
                // argument.
                if (filter.IsExportObjectClass)
                {
                    itemsCount = resource.Items.Count;
                    for (int i = 0; i < itemsCount; i++)
                    {
                        childResource = (Resource.Resource)resource.Items[i];
                        if (childResource.Type == ResourceType.ObjectClassesResource)
                        {
                            MetadataStorage storage = new MetadataStorage();
                            resource.Storage.ExportMetadata(childResource.Identifer, exportPath, storage, true);
                        }
                    }
                }

                // Feature sources sit one level down. Each data-service child is initialized if
                // needed, and each of its items is exported.
                if (filter.IsExportFeatureSource)
                {
                    itemsCount = resource.Items.Count;
                    for (int i = 0; i < itemsCount; i++)
                    {
                        childResource = (Resource.Resource)resource.Items[i];
                        if (childResource.Type == ResourceType.DataServiceResource)
                        {
                            if (!childResource.IsInitialized)
                            {
                                childResource.Initialize();
                            }

                            // Uses the grandchild list of the initialized data service, re-counted
                            // on every pass.
                            for (int tempItemsCount = 0; tempItemsCount < childResource.Items.Count; tempItemsCount++)
                            {
                                Resource.Resource temp = (Resource.Resource)childResource.Items[tempItemsCount];
                                MetadataStorage storage = new MetadataStorage();
                                resource.Storage.ExportMetadata(temp.Identifer, exportPath, storage, true);
                            }
                        }
                    }
                }

                // the last, export itself         
                {
                    // The resource itself is always written last in this mode.
                    MetadataStorage storage = new MetadataStorage();
                    resource.Storage.ExportMetadata(resource.Identifer, exportPath, storage, false);
                }
            }
        }

        /// <summary>
        /// Try to export the metadata, store existed files in the mapDocument and filePath in
        /// the files and filePaths respectively.
        /// </summary>
        /// <param name="resource">Source resource</param>
        /// <param name="exportPath">target path where store metadata file</param>
        /// <param name="filter">An ResourceExportFilter specifying export filter arguments</param>
        /// <param name="existedFiles">A list of existed metadata files;empty list if no metadata files.</param>
        /// <param name="existedFilePaths">A list of All path of existed metadata files; empty list if no metadata files.</param>
        private void TryExportMetadata(Resource.Resource resource, string exportPath, ResourceExportFilter filter, List<string> existedFiles, List<string> existedFilePaths)
        {
            // Dry run of ExportMetadata. Target files that already exist are appended to the two
            // shared lists, so the caller can ask before overwriting.
            if (!resource.IsInitialized)
            {
                resource.Initialize();
            }

            // The filter decides per resource. A resource it rejects is skipped, but its children
            // can still be visited.
            if (filter.CanExport(resource))
            {
                resource.Storage.TryExportMetadata(resource.Identifer, exportPath, existedFiles, existedFilePaths);
            }

            // Recursion happens only outside "selected only" mode, and only through
            // feature-resources, data-service and object-classes containers. Every other type
            // stops the walk.
            if (!filter.IsExportSelected)
            {
                if (resource.Type == ResourceType.FeatureResources ||
                    resource.Type == ResourceType.DataServiceResource ||
                    resource.Type == ResourceType.ObjectClassesResource)
                {
                    int itemsCount = resource.Items.Count;
                    for (int i = 0; i < itemsCount; i++)
                    {
                        Resource.Resource child = (Resource.Resource)resource.Items[i];
                        // The same lists go down the whole recursion, so results from every depth
                        // accumulate in one place.
                        this.TryExportMetadata(child, exportPath, filter, existedFiles, existedFilePaths);
                    }
                }
            }
        }

        private void SelectFeatureClass(string fsName, string schemaName, string className)
        {
            // Requires a non-null _currentProjectNode, which SelectData checks. Paths are built
            // from FEATURERESOURCES with the project's protocol, host and local path.
            ResourceURI uri = _currentProjectNode.Source.Identifer;
            string path = ConstantValue.FEATURERESOURCES;
            ResourceURI uriTemp = new ResourceURI(uri.Protocol, uri.Host, path, uri.LocalPath);

            // Selects the deepest level given. An empty fsName selects the FEATURERESOURCES
            // folder, even when a schema or class name was passed.
            if (String.IsNullOrEmpty(fsName))
            {
                SelectPath(uriTemp.FullPath, this._tvCurrentProject);
            }
            else
            {
                ExpanPath(uriTemp.FullPath, this._tvCurrentProject);
                path = path + "/" + fsName;
                uriTemp = new ResourceURI(uri.Protocol, uri.Host, path, uri.LocalPath);

                // For fsName "A" with an empty schema, it expands FEATURERESOURCES and selects
                // FEATURERESOURCES/A.
                if (String.IsNullOrEmpty(schemaName))
                {
                    SelectPath(uriTemp.FullPath, this._tvCurrentProject);

                }
                else
                {
                    ExpanPath(uriTemp.FullPath, this._tvCurrentProject);
                    path = path + "/" + schemaName;
                    uriTemp = new ResourceURI(uri.Protocol, uri.Host, path, uri.LocalPath);
                    if (String.IsNullOrEmpty(className))
                    {
                        SelectPath(uriTemp.FullPath, this._tvCurrentProject);
                    }
                    else
                    {
                        // Full case: expands FEATURERESOURCES, then /fs and /fs/schema, and
                        // selects /fs/schema/class.
                        ExpanPath(uriTemp.FullPath, this._tvCurrentProject);
                        path = path + "/" + className;
                        uriTemp = new ResourceURI(uri.Protocol, uri.Host, path, uri.LocalPath);
                        SelectPath(uriTemp.FullPath, this._tvCurrentProject);
                    }
                }
            }
        }

        private void ExpanPath(string path, TreeView viewer)
        {
            // Unknown paths are ignored silently, so a missing ancestor simply leaves the rest of
            // the walk without effect.
            if (_resourceNodeDictionary.ContainsKey(path))
            {
                _resourceNodeDictionary[path].Expand();
            }
        }

        private void SelectPath(string path, TreeView viewer)
        {
            // An unregistered path changes nothing.
            if (_resourceNodeDictionary.ContainsKey(path))
            {
                ResourceTreeNode node = _resourceNodeDictionary[path];
                // The selection is always made in _tvCurrentProject.
                _tvCurrentProject.SelectedNode = node;
            }

        }

        private void UpdateResourceTreeNode(ResourceTreeNode node)
        {
            // Recursively brings a node's subtree in line with _showUnavailableResource. The
            // resource is initialized first so its child list is current.
            if (!node.Source.IsInitialized)
            {
                node.Source.Initialize();
            }

            // "Show all" branch. Visible available children are processed recursively, then every
            // hidden child is reattached and processed too, and the hidden list ends empty.
            if (_showUnavailableResource)
            {
                //Judge the visible node first.
                //If one invisible node become valid, remove it from invisible node list and show it
                int count = node.Nodes.Count;
                for (int i = 0; i < count; i++)
                {
                    ResourceTreeNode childNode = (ResourceTreeNode)node.Nodes[i];

                    // Unavailable visible children are left as they are, and the walk does not
                    // enter them.
                    if (childNode.Source.IsAvailable)
                    {
                        this.UpdateResourceTreeNode(childNode);
                    }
                }

                //Update the invisible node
                //remove invisble node from invisible list and show them
                foreach (KeyValuePair<string, ResourceTreeNode> pair in node.InvisibleNodes)
                {
                    ResourceTreeNode childNode = pair.Value;

                    // Reattached nodes go to the end of Nodes.
                    node.Nodes.Add(childNode);

                    //update node's child node
                    this.UpdateResourceTreeNode(childNode);
                }

                //remove all invalid node
                node.InvisibleNodes.Clear();
            }
            else
            {
                // "Hide" branch. The count is taken before the loop because the collection changes
                // only afterwards. Nodes to hide are collected first and removed in a second pass,
                // since removing while indexing would skip entries.
                int count = node.Nodes.Count;
                //invalid node can not be dispalyed
                //the available node need check child node
                for (int i = 0; i < count; i++)
                {
                    ResourceTreeNode childNode = (ResourceTreeNode)node.Nodes[i];

                    //All invisble node is put in reocrd

                    if (childNode.Source.Type != ResourceType.FeatureServer)
                    {
                        // Available children stay and are processed recursively. Unavailable ones
                        // are recorded. Add throws if the same path is already recorded.
                        if (childNode.Source.IsAvailable)
                        {
                            UpdateResourceTreeNode(childNode);
                        }
                        else
                        {
                            node.InvisibleNodes.Add(childNode.Source.Identifer.FullPath, childNode);
                        }
                    }
                    else
                    {
                        // Feature-server children are hidden whenever "show all" is off, whatever
                        // their availability.
                        node.InvisibleNodes.Add(childNode.Source.Identifer.FullPath, childNode);
                    }

                }
                // Detaching happens after the scan. A node that was already hidden is not in
                // Nodes, and removing it is a no-op.
                foreach (KeyValuePair<string, ResourceTreeNode> ent in node.InvisibleNodes)
                {
                    ResourceTreeNode childNode = ent.Value;
                    node.Nodes.Remove(childNode);
                }
            }
        }

        private void UpdateCommands()
        {
            // Walks the command dictionary. Entries that are not Command are skipped, and each
            // command processes its own updates.
            IDictionaryEnumerator ide = this._commandManager.Commands.GetEnumerator();
            while (ide.MoveNext())
            {
                Command cmd = ide.Value as Command;
                // Runs after anything that changes selection or stored metadata, so toolbar and
                // menu state follow the data.
                if (cmd != null)
                {
                    cmd.ProcessUpdates();
                }
            }
        }

        private void ExportToText(XmlElement element, StringBuilder exportStr, int level, string standardName)
        {
            // Elements whose text is empty are skipped along with their whole subtree, so branches
            // with nothing filled in never appear.
            if (!String.IsNullOrEmpty(element.InnerText))
            {
                // An element with no descendant elements prints one line. Otherwise the element's
                // name gets a line of its own and its children follow one level deeper.
                if (element.GetElementsByTagName("*").Count == 0)
                {
                    exportStr.AppendLine(this.IndentStr(level) +
                        this.GetDisplayName(element.Name, standardName) +
                        ": " +
                        element.InnerText);
                }
                else
                {
                    // For <idinfo><title>Roads</title></idinfo> at level 0 the output is the
                    // idinfo name, then a line with three spaces and "title: Roads", each name
                    // replaced by its display name when the standard defines one.
                    exportStr.AppendLine(this.IndentStr(level) +
                        this.GetDisplayName(element.Name, standardName));
                    level++;
                    // Only element children are visited. Text, comment and other node kinds mixed
                    // into a parent are dropped.
                    for (int i = 0; i < element.ChildNodes.Count; i++)
                    {
                        // The cast with as yields null for non-element nodes, which the check
                        // below skips.
                        XmlElement child = element.ChildNodes.Item(i) as XmlElement;
                        if (child != null)
                        {
                            this.ExportToText(child, exportStr, level, standardName);
                        }
                    }
                }
            }
        }

        private string IndentStr(int level)
        {
            string indentString = "";
            // Three spaces per level: level 2 gives six spaces, and zero or a negative level gives
            // an empty string.
            if (level > 0)
            {
                for (; level > 0; level--)
                {
                    indentString = indentString + "   ";
                }
            }
            return indentString;
        }

        private string GetDisplayName(string elementName, string standardName)
        {

            // Looks up the display name for the element in the given standard. A missing
            // descriptor, a null descriptor or an empty display name all fall back to the raw
            // element name.
            IDictionary<string, ElementDescriptor> alElementDescriptor = _metadataService.GetElementDescriptors(standardName);
            if (alElementDescriptor.ContainsKey(elementName))
            {
                ElementDescriptor elementDescriptor = alElementDescriptor[elementName];
                if (elementDescriptor != null)
                {
                    if (!String.IsNullOrEmpty(elementDescriptor.DisplayName))
                    {
                        return elementDescriptor.DisplayName;
                    }
                }
            }
            return elementName;
        }

        private Metadata.Metadata CreateFirstMetadataBrowser()
        {
            // Returns null when nothing is selected, or when a container type has no stored
            // metadata.
            Metadata.Metadata newMetadata = null;
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;

            if (node != null)
            {
                Resource.Resource resource = node.Source;
                IResourceStorage resourceStorage = resource.Storage;
                // Reads the stored metadata for the active standard and the resource type.
                newMetadata = resourceStorage.GetResourceMetadata(node.Source.Identifer, _metadataService.Standard, node.Source.Type);
                if (newMetadata == null)
                {
                    // Only leaf-like resources get metadata made for them. Storage roots, data
                    // services, their collections and object-class folders are left without
                    // metadata.
                    if (resource.Type != ResourceType.ResourceStorageResource &&
                        resource.Type != ResourceType.DataServiceResource &&
                        resource.Type != ResourceType.DataServiceResources &&
                        resource.Type != ResourceType.ObjectClassesResource)
                    {
                        // New metadata is built from the resource's attributes and then stored, so
                        // the next lookup finds it.
                        IDictionary<string, object> attributes = resourceStorage.GetResourceAttributes(resource);
                        newMetadata = _metadataService.CreateMetadata(attributes);

                        //add CIP usage
                        MetadataWPWrapper metadataWP = new MetadataWPWrapper();
                        DateTime dt_src = new DateTime();
                        dt_src = DateTime.Now;
                        // Usage is recorded through MetadataWPWrapper with the current time as
                        // text before the store is attempted.
                        metadataWP.CIPStandardUse(_metadataService.Standard, dt_src.ToString(), true);

                        // A failure in the data-source record or in storing is reported, and the
                        // new metadata is still returned and shown.
                        try
                        {
                            DateTime dt = new DateTime();
                            dt = DateTime.Now;
                            metadataWP.CIPDataSourceUse(resource.GetCIPType(), dt.ToString(), true);

                            resourceStorage.SetResourceMetadata(resource.Identifer, newMetadata, resource.Type);
                        }
                        catch (System.Exception ex)
                        {
                            MetadataViewerUtils.ReportManagedException(ex);
                        }
                    }
                }
                else
                {
                    //When the auto update metadata option is true.
                    //the metadata variable value is set and the metadata is updated and store again.
                    if (_metadataService.MetadataConfiguration.AutoUpdate)
                    {
                        // With AutoUpdate on, variables are refreshed from current attributes and
                        // the result is saved back each time this runs.
                        IDictionary<string, object> attributes = resourceStorage.GetResourceAttributes(resource);
                        _metadataService.ApplyMetadataVariables(newMetadata, attributes, false);
                        try
                        {
                            resourceStorage.SetResourceMetadata(resource.Identifer, newMetadata, resource.Type);
                        }
                        catch (System.Exception ex)
                        {
                            MetadataViewerUtils.ReportManagedException(ex);
                        }
                    }
                }
            }
            return newMetadata;
        }

        private void FolderConnectExecuteCommand(Command cmd)
        {
            // Needs the local descriptor to create a folder storage. Without it the command does
            // nothing.
            if (_localNode == null)
                return;

            Dictionary<string, string> parameters = new Dictionary<string, string>();

            // Pop up a folder selection dialog
            FolderBrowserDialog dlg = new FolderBrowserDialog();
            dlg.Description = ResourceMgr.Instance.GetString("MetadataViewer.FolderConnect.Description");
            dlg.ShowNewFolderButton = false;
            // Cancelling the dialog does nothing.
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                parameters["folder"] = dlg.SelectedPath;

                // A trial Connect checks that the folder works as a storage. Failure leads to the
                // invalid-folder message at the end.
                IResourceStorage newIRs = _resourceStorageManager.CreateResourceStorage(_localNode.Descriptor);
                newIRs.Parameters = parameters;
                // Make sure the path is valid.
                if (newIRs.Connect() == ResourceStorageState.Connected)
                {
                    // A folder whose root is already in the tree is dropped silently after
                    // disconnecting the trial storage.
                    if (_resourceNodeDictionary.ContainsKey(newIRs.RootResource.Identifer.FullPath))
                    {
                        newIRs.Disconnect();
                        return;
                    }

                    // The trial connection is closed before the connect handlers are attached, so
                    // only the second Connect runs ResourceStorageConnectedInternal. That call
                    // builds and registers the node that the lookup below expects.
                    newIRs.Disconnect();
                    newIRs.ResourceStorageConnected += new ResourceStorageEventHandler(OnResourceStorageConnected);
                    newIRs.ResourceStorageToBeDisconnected += new ResourceStorageEventHandler(OnResourceStorageToBeDisconnected);
                    // A failure on the second attempt returns without registering the folder or
                    // saving.
                    if (newIRs.Connect() != ResourceStorageState.Connected)
                    {
                        return;
                    }

                    // The folder path is stored as a "folder" parameter entry in the local
                    // descriptor's registered list, which SaveConfiguration persists.
                    RegisteredStorage registeredStorage = new RegisteredStorage();
                    registeredStorage.Parameter = new List<Parameter>();
                    Parameter para = new Parameter();
                    para.Name = "folder";
                    para.Value = dlg.SelectedPath;
                    registeredStorage.Parameter.Add(para);

                    // The set and its list are created lazily, the first time a folder is added.
                    if (_localNode.Descriptor.RegisteredStorageSet == null)
                    {
                        _localNode.Descriptor.RegisteredStorageSet = new RegisteredStorageSet();
                    }
                    if (_localNode.Descriptor.RegisteredStorageSet.RegisteredStorage == null)
                    {
                        _localNode.Descriptor.RegisteredStorageSet.RegisteredStorage = new List<RegisteredStorage>();
                    }
                    _localNode.Descriptor.RegisteredStorageSet.RegisteredStorage.Add(registeredStorage);

                    // The node exists because the connect event has already run. Linking
                    // StorageEntry lets FolderDisconnectExecuteCommand remove exactly this
                    // registry entry.
                    ResourceStorageTreeNode newNode = (ResourceStorageTreeNode)_resourceNodeDictionary[newIRs.RootResource.Identifer.FullPath];
                    newNode.StorageEntry = registeredStorage;

                    // Focusing the tree before selecting makes _resourceTreeView_Enter adopt its
                    // selection.
                    _tvFolderShotcut.Focus();
                    this._tvFolderShotcut.SelectedNode = newNode;

                    try
                    {
                        // A failed save is reported, but the folder stays connected and in the
                        // tree for this session.
                        _resourceStorageManager.SaveConfiguration();
                    }
                    catch (System.IO.FileNotFoundException ex)
                    {
                        MetadataViewerUtils.ReportManagedException(ex);
                    }
                    catch (System.Exception ex)
                    {
                        MetadataViewerUtils.ReportManagedException(ex);
                    }


                    return;
                }
                else
                {
                    // Reached only when the trial Connect did not reach Connected.
                    MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadataViewer.FolderConnect.InvalidFolder"));
                }
            }
        }

        private void FolderConnectUpdateCommand(Command cmd)
        {
        }

        private void FolderDisconnectExecuteCommand(Command cmd)
        {
            // Reads the folder tree's own selection, not _currentSelectedNode, and acts only on
            // storage root nodes.
            ResourceStorageTreeNode node = _tvFolderShotcut.SelectedNode as ResourceStorageTreeNode;
            if (node != null)
            {
                // Disconnect runs while the handlers are still attached, so
                // ResourceStorageToBeDisconnectedInternal removes the node before they are
                // detached.
                node.Storage.Disconnect();
                node.Storage.ResourceStorageConnected -= new ResourceStorageEventHandler(OnResourceStorageConnected);
                node.Storage.ResourceStorageToBeDisconnected -= new ResourceStorageEventHandler(OnResourceStorageToBeDisconnected);
                // Drops the persisted folder entry that was linked when the shortcut was created.
                // A failed save is reported and the tree change stands.
                _localNode.Descriptor.RegisteredStorageSet.RegisteredStorage.Remove(node.StorageEntry);
                try
                {
                    _resourceStorageManager.SaveConfiguration();
                }
                catch (System.IO.FileNotFoundException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
                catch (System.Exception ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
            }
        }

        private void FolderDisconnectUpdateCommand(Command cmd)
        {
            ResourceStorageTreeNode node = _currentSelectedNode as ResourceStorageTreeNode;
            // Enabled only for a storage root other than the map-session root, which is the only
            // node the disconnect command can act on.
            if (node != null && node != _currentProjectNode)
            {
                cmd.Enabled = true;
            }
            else
            {
                cmd.Enabled = false;
            }
        }

        private void EditMetadataExecuteCommand(Command cmd)
        {
            Exception ex = null;

            // Nothing happens without a resource node selected.
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node != null)
            {
                // The editor is created once and docked to fill. Later edits reuse it, keeping its
                // size and state until a standard change or an exception clears it.
                if (_currentEditor == null)
                {
                    MetadataEditor p_Editor = _metadataService.CreateMetadataEditor();
                    _currentEditor = p_Editor;
                    p_Editor.Dock = DockStyle.Fill;
                }
                Resource.Resource resource = node.Source;
                IResourceStorage resourceStorage = resource.Storage;

                // Attributes come from the same storage and are given to the editor as variables
                // before any metadata is assigned.
                Metadata.Metadata metadata = resourceStorage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                IDictionary<string, object> attributes = resourceStorage.GetResourceAttributes(resource);

                //update the variable in metadatatemplate editor with the selected resource's property
                _currentEditor.Variables = attributes;

                // With no stored metadata the editor opens on metadata freshly built from the
                // attributes. That metadata is not stored unless the edit is committed.
                if (metadata == null)
                {
                    metadata = _metadataService.CreateMetadata(attributes);
                }

                _currentEditor.Text = string.Format(ResourceMgr.Instance.GetString("MetadataEditor.Title"), _metadataService.Standard, node.Text);
                // The editor receives a clone, so closing without committing leaves the stored
                // copy untouched.
                _currentEditor.Metadata = _metadataService.CloneMetadata(metadata);
                _currentEditor.DefaultTemplateName = node.Text;

                // Commits flow through editor_EditCommited, which stores and renders them. These
                // handlers are added on every call and removed in the finally block, so a reused
                // editor never holds duplicates.
                _currentEditor.UpdateAuto += new MetadataEditEventHandler(editor_UpdateAuto);
                _currentEditor.EditCommitted += new MetadataEditEventHandler(editor_EditCommited);

                // Shown runs InitializeUI, and ResizeEnd records the size for the next open.
                _currentEditor.Shown += new EventHandler(EditorShown);
                _currentEditor.ResizeEnd += new EventHandler(EditorResizeEnd);

                // The first open uses 500 by 850, and later opens reuse the last size the user
                // set.
                if (_metadataEditorSize == Size.Empty)
                {
                    _currentEditor.Size = new Size(500, 850);
                }
                else
                {
                    _currentEditor.Size = _metadataEditorSize;
                }

                try
                {
                    // initialize the MetadataEditor's UI when the dialog is shown
                    _currentEditor.ShowDialog();
                }
                catch (Exception e)
                {
                    // The editor is discarded on error, which skips the unsubscribe in the finally
                    // block.
                    ex = e;
                    _currentEditor = null;
                    MetadataViewerUtils.ReportManagedException(ex);
                }
                finally
                {
                    // Detaches all four handlers from a surviving editor.
                    if (_currentEditor != null)
                    {
                        _currentEditor.Shown -= new EventHandler(EditorShown);
                        _currentEditor.ResizeEnd -= new EventHandler(EditorResizeEnd);

                        _currentEditor.EditCommitted -= new MetadataEditEventHandler(editor_EditCommited);
                        _currentEditor.UpdateAuto -= new MetadataEditEventHandler(editor_UpdateAuto);
                    }
                }
                // The edit may have created metadata, which changes which commands apply.
                this.UpdateCommands();
            }
        }

        private void EditMetadataUpdateCommand(Command cmd)
        {
            // While the more-metadata view is on, the browser shows other standards, so commands
            // that act on the active standard are disabled. Most Update methods below start with
            // this check.
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                if (_currentSelectedNode is ResourceTreeNode)
                {
                    cmd.Enabled = true;
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void CopyMetadataExecuteCommand(Command cmd)
        {
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node != null)
            {
                Resource.Resource resource = node.Source;
                // Only metadata for the active standard is copied, and a resource without it
                // leaves the clipboard unchanged.
                Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);

                if (metadata != null)
                {
                    // The clipboard format written here is the one that
                    // PasteMetadataExecuteCommand and its Update method check for.
                    _metadataService.CopyToClipboard(metadata);
                }
            }
        }

        private void CopyMetadataUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                if (node != null)
                {
                    Resource.Resource resource = node.Source;
                    // Enabled only when the selected resource has stored metadata, read fresh on
                    // every update.
                    Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);

                    if (metadata != null)
                    {
                        cmd.Enabled = true;
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void PasteMetadataExecuteCommand(Command cmd)
        {
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            // Needs a resource node and the "Autodesk.Map.Metadata" clipboard format.
            if (node != null && Clipboard.ContainsData("Autodesk.Map.Metadata"))
            {
                Resource.Resource resource = node.Source;
                IResourceStorage resourceStorage = resource.Storage;
                IDictionary<string, object> attributes = resourceStorage.GetResourceAttributes(resource);

                try
                {
                    // The pasted metadata is combined with the target's own attributes, stored
                    // over any existing metadata, and rendered.
                    Metadata.Metadata metadata = _metadataService.CreateMetadataFromClipboard(attributes);
                    resourceStorage.SetResourceMetadata(resource.Identifer, metadata, resource.Type);

                    this.UpdateMetadataBrowser(metadata);
                    UpdateCommands();
                }
                catch (MetadataParsingException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
                catch (Exception ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
            }
        }

        private void PasteMetadataUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                // The clipboard is queried on every update, so the state follows what other
                // applications place there.
                if (_currentSelectedNode is ResourceTreeNode && Clipboard.ContainsData("Autodesk.Map.Metadata"))
                {
                    cmd.Enabled = true;
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void MakeTemplateExecuteCommand(Command cmd)
        {
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node != null)
            {
                Resource.Resource resource = node.Source;
                Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);

                if (metadata != null)
                {
                    // The template set is created on first use so the dialog gets a list to check
                    // names against.
                    if (this._metadataService.CurrentProfile.MetadataTemplateSet == null)
                    {
                        this._metadataService.CurrentProfile.MetadataTemplateSet = new MetadataTemplateSet();
                    }
                    // The dialog gets the existing templates.
                    MetadataTemplateCreateDialog createDlg = new MetadataTemplateCreateDialog(this._metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate);
                    string defaultTemplateName = node.Text;
                    int i = 1;
                    // The default name is the node text, with a counter appended until the name is
                    // free. If "Roads" and "Roads1" exist, the dialog proposes "Roads2".
                    if (_metadataService.CurrentProfile.MetadataTemplateSet.Exists(defaultTemplateName))
                    {
                        do
                        {
                            defaultTemplateName = node.Text + i;
                            i++;
                        }
                        while (_metadataService.CurrentProfile.MetadataTemplateSet.Exists(defaultTemplateName));
                    }
                    createDlg.TemplateName = defaultTemplateName;

                    // Only OK creates the template. A failure is reported and nothing else
                    // changes.
                    if (createDlg.ShowDialog() == DialogResult.OK)
                    {
                        try
                        {
                            this._metadataService.CreateMetadataTemplate(createDlg.TemplateName, metadata);
                        }
                        catch (System.Exception ex)
                        {
                            MetadataViewerUtils.ReportManagedException(ex);
                        }
                    }
                }
            }
        }

        private void MakeTemplateUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                if (node != null)
                {
                    Resource.Resource resource = node.Source;
                    // Enabled only when there is stored metadata to turn into a template.
                    Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);

                    if (metadata != null)
                    {
                        cmd.Enabled = true;
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void UpdateAutoFieldExecuteCommand(Command cmd)
        {
            // The wait cursor stays for the whole command, including the early return.
            using (WaitCursor c = new WaitCursor())
            {
                ResourceTreeNode tn = _currentSelectedNode as ResourceTreeNode;
                if (tn == null)
                    return;

                Resource.Resource resource = tn.Source;
                IResourceStorage resourceStorage = resource.Storage;
                Metadata.Metadata metadata = resourceStorage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                if (metadata != null)
                {
                    // Variables are filled from current attributes without rebuilding the rest,
                    // then saved and shown. Without stored metadata this step is skipped.
                    _metadataService.ApplyMetadataVariables(metadata, resourceStorage.GetResourceAttributes(resource), false);
                    try
                    {
                        resourceStorage.SetResourceMetadata(resource.Identifer, metadata, resource.Type);
                        this.UpdateMetadataBrowser(metadata);
                    }
                    catch (System.Exception ex)
                    {
                        MetadataViewerUtils.ReportManagedException(ex);
                    }
                }

                // The auto-generate use is recorded whenever a resource node is selected,
                // including when it had no metadata to update.
                MetadataWPWrapper metadataWP = new MetadataWPWrapper();
                DateTime dt = new DateTime();
                dt = DateTime.Now;
                metadataWP.CIPAutoGenerateApply(dt.ToString(), true);
            } // end using
        }

        private void UpdateAutoFieldUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                if (node != null)
                {
                    Resource.Resource resource = node.Source;
                    Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                    if (metadata != null)
                    {
                        cmd.Enabled = true;
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void UpdateMetadataExecuteCommand(Command cmd)
        {
            using (WaitCursor c = new WaitCursor())
            {
                ResourceTreeNode tn = _currentSelectedNode as ResourceTreeNode;
                if (tn == null)
                    return;

                Resource.Resource resource = tn.Source;
                IResourceStorage resourceStorage = resource.Storage;
                // Needs existing metadata. Without it the command returns silently.
                Metadata.Metadata metadata = resourceStorage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                if (metadata == null)
                    return;

                // If a template set is in use, the stored metadata is replaced by a new build from
                // the current template and the resource's attributes.
                if (this._metadataService.CurrentProfile.MetadataTemplateSet != null &&
                    this._metadataService.CurrentProfile.MetadataTemplateSet.IsUsed)
                {
                    // An unknown current template name ends the command without a message.
                    MetadataTemplate mt = this._metadataService.CurrentProfile.MetadataTemplateSet.GetByName(this._metadataService.CurrentProfile.MetadataTemplateSet.Current);
                    if (mt == null)
                    {
                        return;
                    }
                    try
                    {
                        // Replaces the metadata completely. Any parse, missing-file or other error
                        // is reported, and the stored copy stays as it was.
                        metadata = this._metadataService.CreateMetadataFromTemplate(mt.Path, resourceStorage.GetResourceAttributes(resource));
                        resourceStorage.SetResourceMetadata(resource.Identifer, metadata, resource.Type);
                        this.UpdateMetadataBrowser(metadata);
                    }
                    catch (MetadataParsingException ex)
                    {
                        MetadataViewerUtils.ReportManagedException(ex);
                    }
                    catch (FileNotFoundException ex)
                    {
                        MetadataViewerUtils.ReportManagedException(ex);
                    }
                    catch (System.Exception ex)
                    {
                        MetadataViewerUtils.ReportManagedException(ex);
                    }
                }
                else
                {
                    // Without a template, the user must confirm a warning that defaults to No
                    // before the metadata is rebuilt from attributes alone.
                    DialogResult result = MessageBox.Show(ResourceMgr.Instance.GetString("MetadataViewer.UpdateAll.EmptyMetadataWarning"),
                        ResourceMgr.Instance.GetString("MessageBox.Title.Warning"),
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Warning,
                        MessageBoxDefaultButton.Button2);

                    if (result != DialogResult.Yes)
                        return;

                    // The rebuilt metadata contains only what attributes supply and replaces the
                    // stored copy.
                    metadata = this._metadataService.CreateMetadata(resourceStorage.GetResourceAttributes(resource));
                    try
                    {
                        resourceStorage.SetResourceMetadata(resource.Identifer, metadata, resource.Type);
                        this.UpdateMetadataBrowser(metadata);
                    }
                    catch (System.Exception ex)
                    {
                        MetadataViewerUtils.ReportManagedException(ex);
                    }
                }
            } // end using
        }

        private void UpdateMetadataUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                // Enabled only when stored metadata exists to be rebuilt.
                ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                if (node != null)
                {
                    Resource.Resource resource = node.Source;
                    Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                    if (metadata != null)
                    {
                        cmd.Enabled = true;
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void CreateMetadataFromTemplateExecuteCommand(Command cmd)
        {

        }

        private void CreateMetadataFromTemplateUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                if (_currentSelectedNode is ResourceTreeNode)
                {
                    // Enabled for a resource node when the profile has at least one template. The
                    // drop-down items do the actual creation.
                    if (_metadataService.CurrentProfile.MetadataTemplateSet != null &&
                        _metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate != null &&
                        _metadataService.CurrentProfile.MetadataTemplateSet.MetadataTemplate.Count != 0)
                    {
                        cmd.Enabled = true;
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void ExportMetadataExecuteCommand(Command cmd)
        {

            // Exporting needs the active document saved to disk. The name must exist as a file,
            // contain a directory separator, and end in ".dwg", compared without case. With no
            // active document this check is skipped.
            Autodesk.AutoCAD.ApplicationServices.Document doc = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument;
            if (doc != null)
            {
                string dwgName = doc.Name;
                // An unsaved drawing has a bare name with no separator and no file on disk, so it
                // fails here.
                if (string.IsNullOrEmpty(dwgName) || !File.Exists(dwgName) || !(dwgName.Contains(Convert.ToString(Path.DirectorySeparatorChar))))
                {
                    MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadataViewer.ExportingDocumentNotSaved"));
                    return;
                }
                else if (String.Compare(new FileInfo(dwgName).Extension, ".dwg", true) != 0)
                {
                    // Files of another type are refused with a separate message.
                    MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadataViewer.DWGMetadataExportSupport"));
                    return;
                }
            }

            Exception ex = null;

            List<string> existedFiles = null;
            ResourceTreeNode selectedTreeNode = _currentSelectedNode as ResourceTreeNode;
            string existedFilePath = null;
            List<string> existedFilePaths = null;

            // Only nodes in the drawing tree can be exported, and only while a project node
            // exists.
            if (selectedTreeNode != null && _currentProjectNode != null)
            {
                // Nodes from the folder tree never reach the export dialog.
                if (selectedTreeNode.TreeView == _tvCurrentProject)
                {
                    ExportResourceDialog dlg = new ExportResourceDialog();
                    dlg.ExportResource = selectedTreeNode.Source;
                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        try
                        {
                            existedFiles = new List<string>();
                            existedFilePaths = new List<string>();
                            // Two passes. TryExportMetadata lists target files that already exist,
                            // and ExportMetadata writes them later. The source is the selected
                            // resource in "selected only" mode, otherwise the whole project root.
                            // DirectoryInfo.FullName turns a relative path into an absolute one.
                            if (dlg.ExportFilter.IsExportSelected)
                            {
                                this.TryExportMetadata(selectedTreeNode.Source, new DirectoryInfo(dlg.ExportPath).FullName, dlg.ExportFilter, existedFiles, existedFilePaths);
                            }
                            else
                            {
                                this.TryExportMetadata(_currentProjectNode.Source, new DirectoryInfo(dlg.ExportPath).FullName, dlg.ExportFilter, existedFiles, existedFilePaths);
                            }

                            // Builds the conflict list with one file per line, indented four
                            // spaces and framed by blank lines. For two files it reads CRLF, "
                            // a.xml" CRLF, "    b.xml" CRLF, CRLF.
                            if (existedFiles.Count > 0)
                            {
                                // The list is inserted into the localized warning text.
                                existedFilePath = "\r\n";
                                int length = existedFiles.Count;
                                for (int i = 0; i < length; i++)
                                {
                                    existedFilePath = existedFilePath + "    " + existedFiles[i] + "\r\n";
                                }
                                existedFilePath = existedFilePath + "\r\n";
                                DialogResult result = MessageBox.Show(string.Format(ResourceMgr.Instance.GetString("MetadataViewer.ExportMetadataFilesAlreadExist"), existedFilePath),
                                    ResourceMgr.Instance.GetString("MessageBox.Title.Warning"), MessageBoxButtons.YesNo,
                                    MessageBoxIcon.Warning,
                                    MessageBoxDefaultButton.Button2);

                                // No, which is the default button, cancels the whole export. Yes
                                // deletes every conflicting file before the export runs.
                                if (result == DialogResult.No)
                                {
                                    return;
                                }

                                // The full paths list, not the display list, drives the deletion.
                                for (int i = 0; i < existedFilePaths.Count; i++)
                                {
                                    File.Delete(existedFilePaths[i]);
                                }
                            }

                            // The real export uses the same source choice as the dry run.
                            if (dlg.ExportFilter.IsExportSelected)
                            {
                                this.ExportMetadata(selectedTreeNode.Source, new DirectoryInfo(dlg.ExportPath).FullName, dlg.ExportFilter);
                            }
                            else
                            {
                                this.ExportMetadata(_currentProjectNode.Source, new DirectoryInfo(dlg.ExportPath).FullName, dlg.ExportFilter);
                            }

                        }
                        catch (Exception e)
                        {
                            ex = e;
                            MetadataViewerUtils.ReportManagedException(ex);
                        }
                    }
                }
            }
        }

        private void ExportMetadatUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                ResourceTreeNode selectedNode = _currentSelectedNode as ResourceTreeNode;
                if (selectedNode != null)
                {
                    // Enabled only for the listed container and class types in the drawing tree.
                    // Folder-tree nodes and the map root are excluded.
                    if (selectedNode.TreeView == _tvCurrentProject)
                    {
                        ResourceType type = selectedNode.Source.Type;

                        // The type list here decides which selections open the export dialog.
                        if (type == ResourceType.FeatureResources ||
                            type == ResourceType.FeatureServer ||
                            type == ResourceType.DataStoresResources ||
                            type == ResourceType.ObjectClassResource ||
                            type == ResourceType.MapFileSessionResource ||
                            type == ResourceType.FeatureClassResources ||
                            type == ResourceType.DataServiceResource ||
                            type == ResourceType.ObjectClassesResource)
                        {
                            cmd.Enabled = true;
                        }
                        else
                        {
                            cmd.Enabled = false;
                        }
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void ImportMetadataUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                // Enabled once a project node exists. Otherwise Enabled is left as it was.
                if (_currentProjectNode != null)
                {
                    cmd.Enabled = true;
                }
            }
        }

        private void RefreshResourceExecuteCommand(Command cmd)
        {
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node != null)
            {
                Resource.Resource resource = node.Source;
                try
                {
                    // The storage reloads the resource. A missing directory or file is reported,
                    // and the node keeps its old text.
                    resource.Storage.RefreshResource(resource.Identifer);
                    // If the reload left no child nodes but the resource has children, the
                    // placeholder is restored so it can be expanded.
                    if (node.Nodes.Count == 0)
                    {
                        if (resource.HasChildren)
                        {
                            node.Nodes.Add(node.DummyNode);
                        }
                    }

                    node.Text = resource.DisplayName;
                    // The project root keeps its localized map label instead of the resource
                    // display name.
                    if (node == _currentProjectNode)
                    {
                        node.Text = ResourceMgr.Instance.GetString("MetadataViewer.TreeView.MapRootNode.Text");
                    }
                }
                catch (DirectoryNotFoundException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
                catch (FileNotFoundException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
            }
        }

        private void RefreshResourceUpdateCommand(Command cmd)
        {
            // Refresh applies to any resource node, even while the more-metadata view is on.
            if (_currentSelectedNode is ResourceTreeNode)
            {
                cmd.Enabled = true;
            }
            else
            {
                cmd.Enabled = false;
            }
        }

        private void PublishMetadataExecuteCommand(Command cmd)
        {
            Exception ex = null;
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node != null)
            {
                Resource.Resource resource = node.Source;
                // Publishing needs metadata for the active standard. The SaveFileDialog filter
                // index is one-based: 1 writes XML, 2 writes HTML through the selected stylesheet,
                // 3 writes indented text.
                Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                if (metadata != null)
                {
                    System.Windows.Forms.SaveFileDialog sfDlg = new System.Windows.Forms.SaveFileDialog();
                    // The node text becomes the proposed file name.
                    sfDlg.FileName = node.Text;
                    sfDlg.Filter = ResourceMgr.Instance.GetString("MetadataViewer.PublishMetadata.Filter");
                    if (sfDlg.ShowDialog() == DialogResult.OK)
                    {
                        // XML path. The extension check is case-sensitive, so "a.XML" becomes
                        // "a.XML.xml".
                        if (sfDlg.FilterIndex == 1)
                        {
                            FileStream fileStream = null;
                            try
                            {
                                string file = sfDlg.FileName;
                                // ".xml" is appended only if missing.
                                if (!file.EndsWith(".xml"))
                                {
                                    file = file + ".xml";
                                }
                                // FileMode.Create overwrites an existing file of the same name.
                                fileStream = new FileStream(file, FileMode.Create);
                                _metadataService.SerializerMetadata(fileStream, metadata);
                                fileStream.Flush();
                                fileStream.Close();

                            }
                            catch (Exception e)
                            {
                                ex = e;
                                MetadataViewerUtils.ReportManagedException(ex);
                            }
                        }
                        // HTML path. It needs a real stylesheet selected in the combo box and
                        // reports a missing stylesheet file before transforming.
                        if (sfDlg.FilterIndex == 2)
                        {
                            try
                            {
                                // Encoding changes the fetched metadata object in place before the
                                // transform.
                                _metadataService.Handler.EncodeMetadata(metadata, _metadataService.Standard);
                                // The combo box choice sets the published style, so the HTML
                                // matches what the browser shows for that entry.
                                MetadataStylesheet style = _tscbbStylesheet.SelectedItem as MetadataStylesheet;
                                if (!File.Exists(MetadataConstants.METADATA_CONFIGURATION_PATH + style.Path))
                                {
                                    MetadataViewerUtils.PushError(string.Format(ResourceMgr.Instance.GetString("MetadataViewer.StyleSheetCanNotFound"), (MetadataConstants.METADATA_CONFIGURATION_PATH + style.Path)));
                                    return;
                                }
                                string xslFiletobeUsed = MetadataConstants.METADATA_CONFIGURATION_PATH + style.Path;

                                XslCompiledTransform transform = new XslCompiledTransform();
                                // XsltSettings(true, true) turns on the document() function and
                                // embedded script for the loaded stylesheet.
                                XsltSettings settings = new XsltSettings(true, true);
                                transform.Load(xslFiletobeUsed, settings, null);

                                // The metadata is saved to an intermediate XML file built from the
                                // Internet cache folder path, then read back for the transform.
                                string tempFilePathXML = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) + @"temp.xml";
                                metadata.Content.OwnerDocument.Save(tempFilePathXML);

                                XmlReader xmlReader = XmlReader.Create(tempFilePathXML);

                                // ".html" is appended when missing, with the same case-sensitive
                                // check as the XML path.
                                string tempFilePathHTML = sfDlg.FileName;
                                if (!tempFilePathHTML.EndsWith(".html"))
                                {
                                    tempFilePathHTML = tempFilePathHTML + ".html";
                                }
                                XmlWriter xmlWriter = XmlWriter.Create(tempFilePathHTML);

                                // Reads the intermediate XML and writes the transformed output to
                                // the chosen file.
                                transform.Transform(xmlReader, xmlWriter);
                                xmlReader.Close();
                                xmlWriter.Close();
                            }
                            catch (Exception e)
                            {
                                ex = e;
                                MetadataViewerUtils.ReportManagedException(ex);
                            }
                        }
                        // Text path. It uses the same indented rendering as the browser's Text
                        // entry, but without HTML escaping. Exceptions here are not caught.
                        if (sfDlg.FilterIndex == 3)
                        {
                            _metadataService.Handler.EncodeMetadata(metadata, _metadataService.Standard);
                            StringBuilder sb = new StringBuilder();
                            // ExportToText works on the encoded content.
                            this.ExportToText(metadata.Content, sb, 0, _metadataService.Standard);
                            string file = sfDlg.FileName;
                            if (!file.EndsWith(".txt"))
                            {
                                file = file + ".txt";
                            }
                            StreamWriter swOut = new StreamWriter(file);
                            swOut.Write(sb.ToString());
                            swOut.Close();
                        }
                    }
                }
            }
        }

        private void PublishMetadataUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                ResourceTreeNode selectedNode = _currentSelectedNode as ResourceTreeNode;
                if (selectedNode != null)
                {
                    Resource.Resource resource = selectedNode.Source;

                    // Enabled only when the active standard has stored metadata.
                    if (resource.Storage.GetResourceMetadata(selectedNode.Source.Identifer, _metadataService.Standard, resource.Type) != null)
                    {
                        cmd.Enabled = true;
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void PrintMetadataExecuteCommand(Command cmd)
        {
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node != null)
            {
                Resource.Resource resource = node.Source;
                Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);

                if (metadata != null)
                {
                    // Prints whatever the browser shows at that moment, through its print command
                    // with the dialog shown. This happens only when active-standard metadata
                    // exists.
                    this._metadataBrowser.Document.ExecCommand("Print", true, null);
                }
            }
        }

        private void PrintMetadataUpdateCommand(Command cmd)
        {
            if (_tsbMoreMetadata.Checked)
            {
                cmd.Enabled = false;
            }
            else
            {
                ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                if (node != null)
                {
                    Resource.Resource resource = node.Source;
                    Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                    if (metadata != null)
                    {
                        cmd.Enabled = true;
                    }
                    else
                    {
                        cmd.Enabled = false;
                    }
                }
                else
                {
                    cmd.Enabled = false;
                }
            }
        }

        private void MoreMetadataExecuteCommand(Command cmd)
        {
            // Toggles the command's Checked state, then either shows every other standard's
            // metadata as one text page or returns to the normal rendering.
            using (WaitCursor c = new WaitCursor())
            {
                // The new checked state decides the branch, and MoreMetadataUpdateCommand later
                // reads the same flag.
                cmd.Checked = !cmd.Checked;
                if (cmd.Checked)
                {
                    ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                    if (node != null)
                    {
                        Resource.Resource resource = node.Source;
                        IResourceStorage resourceStorage = resource.Storage;
                        StringBuilder allDisplayStr = new StringBuilder();
                        // For each standard the profiles are scanned in order. The active
                        // standard's name is skipped, and only the first profile with stored
                        // metadata is rendered.
                        for (int i = 0; i < this._metadataService.MetadataConfiguration.MetadataStandard.Count; i++)
                        {
                            for (int j = 0; j < this._metadataService.MetadataConfiguration.MetadataStandard[i].MetadataProfile.Count; j++)
                            {
                                string standard = this._metadataService.MetadataConfiguration.MetadataStandard[i].MetadataProfile[j].Name;
                                // The active standard is already in the normal view, so it is left
                                // out here.
                                if (standard.Equals(_metadataService.Standard))
                                {
                                    continue;
                                }
                                Metadata.Metadata metadata = resourceStorage.GetResourceMetadata(resource.Identifer, standard, resource.Type);

                                // Each block is the profile name, its indented text, and a dashed
                                // divider with a blank line, encoded with that profile's own
                                // handler.
                                if (metadata != null)
                                {
                                    this._metadataService.GetHandler(standard).EncodeMetadata(metadata, standard);
                                    allDisplayStr.AppendLine(standard);
                                    this.ExportToText(metadata.Content, allDisplayStr, 0, standard);
                                    allDisplayStr.AppendLine("---------------------------------------------------------------------------------------");
                                    allDisplayStr.AppendLine(" ");
                                    // Ends the profile scan for this standard after the first
                                    // match and moves to the next standard.
                                    break;
                                }
                            }
                        }
                        // HTML-encoding, <br> for newlines and &nbsp; for spaces keep the text
                        // layout in the browser, as in UpdateMetadataBrowser.
                        string srcText = System.Net.WebUtility.HtmlEncode(allDisplayStr.ToString());
                        srcText = srcText.Replace(Environment.NewLine, "<br>");
                        // To support legacy browser, convert continuous space to html supported space
                        srcText = srcText.Replace(" ", "&nbsp;");

                        // The text is wrapped in a minimal UTF-8 XHTML page inside a label
                        // element.
                        srcText = "<html xmlns=\"http://www.w3.org/1999/xhtml\">" +
                                "\t\t<head>" +
                                "\t\t\t<meta http-equiv=\"Content-Type\" content=\"text/html; charset=utf-8\" />" +
                                "\t\t    <title></title>" +
                                "\t\t</head>" +
                                "\t\t<body>" +
                                "\t\t    <label>" +
                                srcText +
                                "\t\t\t</label>" +
                                "\t\t</body>" +
                                "</html>";

                        this._metadataBrowser.DocumentText = srcText;

                        // Setting both URLs to the same value keeps the command checked on later
                        // updates until UpdateMetadataBrowser changes _currentMetadataUrl.
                        string url = this._metadataBrowser.Url.ToString();
                        this._currentMetadataUrl = url;
                        this._priorMetadataUrl = url;
                    }
                }
                else
                {
                    ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                    if (node != null)
                    {
                        Resource.Resource resource = node.Source;
                        Metadata.Metadata metadata = resource.Storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type);
                        this.UpdateMetadataBrowser(metadata);
                    }
                }
                this.UpdateCommands();
            } // end using
        }

        private void MoreMetadataUpdateCommand(Command cmd)
        {
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node != null)
            {
                Resource.Resource resource = node.Source;
                IResourceStorage resourceStorage = resource.Storage;

                Metadata.Metadata metadata = null;
                // Finds whether any other profile has metadata for this resource. Both loops stop
                // at the first match, so the check costs at most one hit.
                for (int i = 0; i < this._metadataService.MetadataConfiguration.MetadataStandard.Count; i++)
                {
                    for (int j = 0; j < this._metadataService.MetadataConfiguration.MetadataStandard[i].MetadataProfile.Count; j++)
                    {
                        string standard = this._metadataService.MetadataConfiguration.MetadataStandard[i].MetadataProfile[j].Name;
                        if (standard.Equals(_metadataService.Standard))
                        {
                            continue;
                        }
                        metadata = resourceStorage.GetResourceMetadata(resource.Identifer, standard, resource.Type);

                        if (metadata != null)
                        {
                            break;
                        }
                    }
                    // Leaves the outer loop once the inner loop has found metadata.
                    if (metadata != null)
                    {
                        break;
                    }
                }

                // With no other metadata the view cannot be shown, so the command is unchecked and
                // disabled.
                if (metadata == null)
                {
                    cmd.Checked = false;
                    cmd.Enabled = false;
                }
                else
                {
                    cmd.Enabled = true;
                    // The view is switched off once the browser has moved to something else, such
                    // as a new selection or a stylesheet change.
                    if (!_priorMetadataUrl.Equals(_currentMetadataUrl))
                    {
                        cmd.Checked = false;
                    }
                }
            }
            else
            {
                cmd.Checked = false;
                cmd.Enabled = false;
            }

            // The stylesheet selector is locked while the combined view is showing, and re-enabled
            // when it is off.
            _tscbbStylesheet.Enabled = !cmd.Checked;
        }
        #endregion

        #region Event handler

        private void EditorResizeEnd(object sender, EventArgs e)
        {
            // The recorded size is reused the next time the editor opens.
            Size size = ((Form)sender).Size;
            _metadataEditorSize = size;
        }

        private void EditorShown(object sender, EventArgs e)
        {
            // Uses _currentEditor rather than sender. If the editor was discarded, nothing is
            // initialized.
            MetadataEditor metadataEditor = _currentEditor;
            if (metadataEditor != null)
            {
                //just run this function in MetadataEditor's first life
                metadataEditor.InitializeUI();
            }
        }

        private void _resourceTreeView_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            using (WaitCursor c = new WaitCursor())
            {
                // Loads children lazily on first expansion. Non-resource nodes expand with no
                // action.
                ResourceTreeNode node = e.Node as ResourceTreeNode;
                if (node == null)
                    return;

                // remove dummy node
                if (node.Nodes.Contains(node.DummyNode))
                {
                    // The placeholder goes before loading, so only real children remain.
                    node.Nodes.Remove(node.DummyNode);
                }

                //FeatureClass resource need refresh itsel before its expanded,or its map resources will be lost.
                //If the feature class and it's child(MapFile) resource are expanded one by one,the order can't guarantee in which these two event are fired
                if (_bNeedRefreshResourceTree)
                {
                    // After a ReplaceResources modification, the first data-service node expanded
                    // is refreshed and the flag cleared. Expanding any other type leaves the flag
                    // set.
                    if (node.Source.Type == ResourceType.DataServiceResource)
                    {
                        node.Source.Storage.RefreshResource(node.Source.Identifer);
                        _bNeedRefreshResourceTree = false;//The refresh only needs be done once
                    }
                }

                // Already initialized resources keep their existing children.
                if (node.Source.IsInitialized)
                    return;

                // A missing directory or file is reported. The expansion is not cancelled, so the
                // node opens with whatever children it has.
                try
                {
                    node.Source.Initialize();
                }
                catch (DirectoryNotFoundException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                    return;
                }
                catch (FileNotFoundException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                    return;
                }
            } // end using
        }

        private void _resourceTreeView_MouseClick(object sender, MouseEventArgs e)
        {
            TreeView tv = (TreeView)sender;

            if (tv != null)
            {
                Point pt = e.Location;
                TreeNode tn = tv.GetNodeAt(pt);
                if (tn != null)
                {
                    // A right click selects the node under the cursor before the context menu
                    // opens, so menu commands act on it. Left clicks leave selection to the tree.
                    if (e.Button == MouseButtons.Right)
                    {
                        tv.SelectedNode = tn;
                    }
                }
            }
        }

        private void _resourceTreeView_Enter(object sender, EventArgs e)
        {
            TreeView tn = (TreeView)sender;
            if (tn != null)
            {
                // When a tree gains focus its own selection becomes _currentSelectedNode. This is
                // how switching between the two trees changes the target of every command.
                if (_currentSelectedNode != tn.SelectedNode)
                {
                    TreeNode node = tn.SelectedNode;
                    // A tree with nothing selected sets the current node to null, and the browser
                    // keeps its last page.
                    _currentSelectedNode = node;

                    ResourceTreeNode resourceNode = node as ResourceTreeNode;
                    // Resource nodes show their active-standard metadata, or the no-metadata page
                    // when none is stored.
                    if (resourceNode != null)
                    {
                        Metadata.Metadata metadata = resourceNode.Source.Storage.GetResourceMetadata(resourceNode.Source.Identifer,
                            _metadataService.Standard,
                            resourceNode.Source.Type);
                        UpdateMetadataBrowser(metadata);
                    }

                    // Commands are refreshed whether or not the node was a resource node.
                    this.UpdateCommands();
                }
            }
        }

        private void editor_EditCommited(object sender, MetadataEditEventArgs e)
        {
            ResourceTreeNode resourceNode = _currentSelectedNode as ResourceTreeNode;
            if (resourceNode != null)
            {
                IResourceStorage resourceStorage = resourceNode.Source.Storage;
                try
                {
                    // The committed metadata is cloned and emptied of blank elements before
                    // storing, so the editor's own copy is not changed.
                    Metadata.Metadata metadate = _metadataService.CloneMetadata(e.Metadata);
                    // CleanEmptyXmlElement removes empty elements left by blank fields, so the
                    // stored XML and the text view omit them.
                    XmlService.CleanEmptyXmlElement(metadate.Content);
                    resourceStorage.SetResourceMetadata(resourceNode.Source.Identifer, metadate, resourceNode.Source.Type);
                    this.UpdateMetadataBrowser(metadate);
                }
                catch (System.Exception ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
            }
        }

        private void editor_UpdateAuto(object sender, MetadataEditEventArgs e)
        {
            ResourceTreeNode resourceNode = _currentSelectedNode as ResourceTreeNode;
            if (resourceNode != null)
            {
                IDictionary<string, object> attributes = resourceNode.Source.Storage.GetResourceAttributes(resourceNode.Source);
                // Refreshes the editor's metadata in place from current attributes, without
                // storing it. Storing happens only on commit.
                _metadataService.ApplyMetadataVariables(e.Metadata, attributes, false);
                // The editor's variable list is replaced too, so it shows the same values it just
                // applied.
                _currentEditor.Variables = attributes;
            }
        }

        private void _tscbbStylesheet_SelectedIndexChanged(object sender, EventArgs e)
        {
            using (WaitCursor c = new WaitCursor())
            {
                // Nothing is rendered without a resource node. Otherwise stored metadata is read
                // and rendered with the new style.
                ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
                if (node == null)
                    return;

                Metadata.Metadata metadata = node.Source.Storage.GetResourceMetadata(node.Source.Identifer,
                    _metadataService.Standard,
                    node.Source.Type);

                this.UpdateMetadataBrowser(metadata);
            }
        }

        private void _cmsCreateFromTemplate_Opening(object sender, CancelEventArgs e)
        {
            // Rebuilt on every opening, so template set or current-template changes show up
            // without any other hook.
            this.UpdateCreateFromTemplateMenu();
        }

        private void _ctsmiCreateFromTemplate_Click(object sender, EventArgs e)
        {
            using (WaitCursor c = new WaitCursor())
            {
                Resource.Resource resource = null;
                Metadata.Metadata metadata;
                IResourceStorage resourceStorage;

                // Without a resource node the click is ignored.
                if (_currentSelectedNode is ResourceTreeNode)
                {
                    resource = (_currentSelectedNode as ResourceTreeNode).Source;
                }
                else
                {
                    return;
                }

                resourceStorage = resource.Storage;

                IDictionary<string, object> attributes = resourceStorage.GetResourceAttributes(resource);

                // The template comes from the Tag that UpdateCreateFromTemplateMenu set on each
                // item.
                MetadataTemplate mt = ((ToolStripItem)sender).Tag as MetadataTemplate;
                try
                {
                    // Replaces any stored metadata with a build from the template and the
                    // resource's attributes, then renders it and refreshes commands. Errors are
                    // reported and nothing is stored.
                    metadata = _metadataService.CreateMetadataFromTemplate(mt.Path, attributes);
                    resourceStorage.SetResourceMetadata(resource.Identifer, metadata, resource.Type);
                    this.UpdateMetadataBrowser(metadata);
                    UpdateCommands();
                }
                catch (MetadataParsingException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
                catch (FileNotFoundException ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
                catch (System.Exception ex)
                {
                    MetadataViewerUtils.ReportManagedException(ex);
                }
            }
        }

        private void _cmsResourceTreeView_Opening(object sender, CancelEventArgs e)
        {
            // The shared context menu does not open when nothing has been selected yet.
            if (this._currentSelectedNode == null)
            {
                e.Cancel = true;
            }
        }

        private void _tsbMetadataOptions_Click(object sender, EventArgs e)
        {
            // The options dialog is modal. Commands are refreshed afterwards because the options
            // can change what is allowed.
            MetadataOptionsEditor editor = _metadataService.CreateMetadataOptionsEditor();
            editor.ShowDialog();
            UpdateCommands();
        }

        private void _cbShowAllFeatureClasses_CheckedChanged(object sender, EventArgs e)
        {
            // Copies the checkbox into the flag that ResourceModifiedInternal and
            // UpdateResourceTreeNode read.
            if (this._cbShowAllFeatureClasses.Checked)
            {
                _showUnavailableResource = true;
            }
            else
            {
                _showUnavailableResource = false;
            }

            ResourceURI projectURI;
            ResourceURI uri;
            // Only the feature-resources subtree of the drawing is reshaped, and only when a
            // project node exists.
            ResourceStorageTreeNode projectNodeCache = _currentProjectNode;
            if (projectNodeCache != null)
            {
                projectURI = projectNodeCache.Source.Identifer;
                // The key is built by appending FEATURERESOURCES to the project URI's path,
                // keeping its protocol, host and local path.
                uri = new ResourceURI(projectURI.Protocol, projectURI.Host, projectURI.Path + ConstantValue.FEATURERESOURCES, projectURI.LocalPath);
                // The returned resource is discarded.
                _currentProjectNode.Storage.GetResource(uri);
                // The feature-resources node must already be in the dictionary or the indexer
                // throws. Its subtree is then shown or hidden recursively.
                UpdateResourceTreeNode(_resourceNodeDictionary[uri.FullPath]);
            }
        }

        //When the DWG label is clicked, the DWG folder is expanded and Shortcut folder is collapsed.
        //If DWG folder has been expanded,it is collapsed and expand the Shortcut folder.
        private void _labCurrentDrawing_Click(object sender, EventArgs e)
        {
            // The flag keeps _scLeftSide_SplitterMoved from saving these programmatic distances as
            // the user's normal split.
            _internalSplitterMove = true;
            // If neither section is collapsed, the drawing section collapses to 22. If either is
            // collapsed, the normal split is restored. With a Height of 400 the collapsed
            // positions are 22 and 375.
            if (_scLeftSide.SplitterDistance != 22 &&
                _scLeftSide.SplitterDistance != _scLeftSide.Height - 25)
            {
                // Fixing the splitter stops dragging while a section is collapsed. Only the
                // drawing flag changes, so only its glyph flips.
                _scLeftSide.SplitterDistance = 22;
                _scLeftSide.IsSplitterFixed = true;
                _isExpandedDWG = false;
                _isExpandedFolder = true;
            }
            else
            {
                // Restoring clears both collapsed states.
                _scLeftSide.SplitterDistance = _normalSplitterDistance;
                _scLeftSide.IsSplitterFixed = false;
                _isExpandedDWG = true;
                _isExpandedFolder = true;
            }

            // Cleared only after both assignments so the move handler never records a collapsed
            // position.
            _internalSplitterMove = false;
            // Both labels repaint, because clicking one can change the other's glyph state.
            _labCurrentDrawing.Invalidate();
            _labFolderShortcut.Invalidate();
        }

        //When the Shortcut label is clicked, the Shortcut folder is expanded and DWG folder is collapsed.
        //If Shortcut folder has been expanded,it is collapsed and expand the DWG folder.  
        private void _labFolderShortcut_Click(object sender, EventArgs e)
        {
            // Mirror of the drawing-label click. The folder section collapses to Height - 25, or
            // the normal split returns when either section is already collapsed.
            _internalSplitterMove = true;
            if (_scLeftSide.SplitterDistance != 22 && _scLeftSide.SplitterDistance != _scLeftSide.Height - 25)
            {
                // With a Height of 400 the splitter goes to 375, leaving the folder title bar
                // visible at the bottom.
                _scLeftSide.SplitterDistance = _scLeftSide.Height - 25;
                _scLeftSide.IsSplitterFixed = true;
                _isExpandedFolder = false;
                _isExpandedDWG = true;
            }
            else
            {
                // Reopens both sections at the user's last split.
                _scLeftSide.SplitterDistance = _normalSplitterDistance;
                _scLeftSide.IsSplitterFixed = false;
                _isExpandedFolder = true;
                _isExpandedDWG = true;
            }
            _internalSplitterMove = false;
            _labCurrentDrawing.Invalidate();
            _labFolderShortcut.Invalidate();
        }

        //When the LeftSide's SplitterDistance changed, update the _normalSplitterDistance record.
        private void _scLeftSide_SplitterMoved(object sender, SplitterEventArgs e)
        {
            // Only user drags update the normal distance. SplitY is the new splitter position.
            if (!_internalSplitterMove)
            {
                _normalSplitterDistance = e.SplitY;
            }
        }

        #region Paint the Title Bar
        private void _labCurrentDrawing_Paint(object sender, PaintEventArgs e)
        {
            Control control = (Control)sender;
            // The glyph follows the state flags set by the click handlers, not the splitter
            // position.
            if (_isExpandedDWG)
            {
                Rectangle bounds = control.ClientRectangle;
                GraphicUtility.DrawCollapseTitleBar(e.Graphics, bounds, control.Text, control.Font, true);
            }
            else
            {
                Rectangle bounds = control.ClientRectangle;
                GraphicUtility.DrawExpandTitleBar(e.Graphics, bounds, control.Text, control.Font, true);
            }
        }

        private void _labFolderShortcut_Paint(object sender, PaintEventArgs e)
        {
            Control control = (Control)sender;
            if (_isExpandedFolder)
            {
                Rectangle bounds = control.ClientRectangle;
                GraphicUtility.DrawCollapseTitleBar(e.Graphics, bounds, control.Text, control.Font, true);
            }
            else
            {
                Rectangle bounds = control.ClientRectangle;
                GraphicUtility.DrawExpandTitleBar(e.Graphics, bounds, control.Text, control.Font, true);
            }
        }
        #endregion

        private void _tcRightSide_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
        //when the splitterMoved of Main splitcontainer ,collapse/expand the left title bar
        private void _scMainContainer_SplitterMoved(object sender, SplitterEventArgs e)
        {
            // Runs when the main split moves. It re-applies the collapsed title-bar split of each
            // collapsed section, under the internal-move flag.
            _internalSplitterMove = true;
            if (!_isExpandedDWG)
            {
                // Assigning 18 and then 17 makes the final assignment differ from the current
                // value, whatever it was.
                this._scCurrentDrawing.SplitterDistance = 18;
                this._scCurrentDrawing.SplitterDistance = 17;
            }
            // Same two-step reset for the folder section when it is collapsed.
            if (!_isExpandedFolder)
            {
                this._scFolderShotcut.SplitterDistance = 18;
                this._scFolderShotcut.SplitterDistance = 17;
            }
            _internalSplitterMove = false;
        }

        private void _tsllLearnMore_Click(object sender, EventArgs e)
        {
            string helpFile, path;
            unsafe
            {
                // Copies the module path returned as a native character pointer into a managed
                // string.
                path = new string(Module1.GetPathName());
            }
            // The path must contain a backslash. The file name after the last one is dropped and
            // the help file name appended in the same folder.
            int index = path.LastIndexOf('\\');
            path = path.Remove(index); //remove the dll name
            helpFile = path + "\\quadator_NFW.chm";
            // Opens the help file at its default topic.
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(helpFile,"");
        }

        private void _tsbHelp_Click(object sender, EventArgs e)
        {
            MetadataViewerUtils.ShowHelp("metadata_viewer_dialog_box");
        }

        /// <summary>
        /// Same help topic as the toolbar help button.
        /// </summary>
        private void HelpRequest(object sender, HelpEventArgs e)
        {
            MetadataViewerUtils.ShowHelp("metadata_viewer_dialog_box");
        }

        /// <summary>
        /// Set a ToolStripButton's owner as focused.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ToolStrip_Focus(object sender, EventArgs e)
        {
            // Hovering a button focuses its ToolStrip so the first click reaches the button. Any
            // exception, including a failed cast when the sender is not a ToolStripButton, is
            // ignored.
            try
            {
                // set the foucus 
                ((ToolStripButton)sender).Owner.Focus();
            }
            catch (System.Exception)
            {
            }
        }
        #endregion

        /// <summary>
        /// Releases the designer components and the native resources.
        /// </summary>
        private void OnDispose()
        {
            // Releases the designer's container and its components, then the native resources.
            IContainer container = components;
            if (container != null)
            {
                container.Dispose();
            }
            // Native resources are released after the managed components.
            this.ReleaseNativeResources();
        }

        /// <summary>
        /// Clean up any resources being used
        /// </summary>
        /// <param name="disposing">True if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Explicit disposal releases managed components and native resources, and the finally
            // block makes sure base disposal runs even if that throws.
            if (disposing)
            {
                try
                {
                    this.OnDispose();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                // Finalizer path. Only native resources are released, because other managed
                // objects may already be finalized.
                try
                {
                    this.ReleaseNativeResources();
                }
                finally
                {
                    base.Dispose(false);
                }
            }
        }
    }
}
