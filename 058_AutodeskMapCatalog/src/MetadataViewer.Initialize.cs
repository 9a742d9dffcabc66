// 058's viewer: the members its callers use that its other files do not hold (the first showing's setup, the
// selection's handler, the release of the document reactor), written from the viewer's own fields and handlers.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Map.Catalog.Resource;
using Autodesk.Map.Metadata;
using Autodesk.Map.Metadata.Common.Commands;

namespace Autodesk.Map.Catalog
{
    public partial class MetadataViewer
    {
        /// <summary>
        /// Sets the viewer up when first shown: the metadata service, the storage kinds, the commands of the tool strips
        /// and menus, the folder shortcuts registered before, the current drawing's map session and the document
        /// reactor. False when the metadata service cannot start (the palette is then not shown).
        /// </summary>
        public bool InitializeMetadataViewer()
        {
            if (_bInitialized)
                return true;

            _metadataService = MetadataService.Instance;
            if (!_metadataService.Initialize(false))
            {
                MetadataViewerUtils.PushError(ResourceMgr.Instance.GetString("MetadtaViewer.MetadataServiceInitializationFail"));
                return false;
            }
            _metadataService.MetadataStandardChanged += new EventHandler(OnMetadataStandardChanged);
            _resourceStorageManager = new ResourceStorageManager();

            _commandManager = new CommandManager();
            AddCommand(Constants.COMMAND_FOLDER_CONNECT, FolderConnectExecuteCommand, FolderConnectUpdateCommand, _tsbAddFolderShotcut);
            AddCommand(Constants.COMMAND_FOLDER_DISCONNECT, FolderDisconnectExecuteCommand, FolderDisconnectUpdateCommand, _tsbRemoveFolderShotcut);
            AddCommand(Constants.COMMAND_EDIT_METADATA, EditMetadataExecuteCommand, EditMetadataUpdateCommand, _tsbEditMetadata, _ctsmiEditMetadata);
            AddCommand(Constants.COMMAND_COPY_METADATA, CopyMetadataExecuteCommand, CopyMetadataUpdateCommand, _ctsmiCopyMetadata);
            AddCommand(Constants.COMMAND_PASTE_METADATA, PasteMetadataExecuteCommand, PasteMetadataUpdateCommand, _ctsmiPasteMetadata);
            AddCommand(Constants.COMMAND_MAKE_TEMPLATE, MakeTemplateExecuteCommand, MakeTemplateUpdateCommand, _tsbMakeTemplate, _ctsmiMakeTemplate);
            AddCommand(Constants.COMMAND_UPDATE_AUTOFIELD, UpdateAutoFieldExecuteCommand, UpdateAutoFieldUpdateCommand, _tsbUpdateAutoField, _ctsmiUpdateAutoField);
            AddCommand(Constants.COMMAND_UPDATE_METADATA, UpdateMetadataExecuteCommand, UpdateMetadataUpdateCommand, _tsbUpdateAll, _ctsmiUpdateAll);
            AddCommand(Constants.COMMAND_CRAETE_METADATA_FROM_TEMPLATE, CreateMetadataFromTemplateExecuteCommand, CreateMetadataFromTemplateUpdateCommand, _ctsmiCreateFromTemplate);
            AddCommand(Constants.COMMAND_EXPORT_METADATA, ExportMetadataExecuteCommand, ExportMetadatUpdateCommand, _tsbExportResource, _tsmiExportResource);
            AddCommand(Constants.COMMAND_IMPORT_METADATA, ImportMetadataExecuteCommand, ImportMetadataUpdateCommand, _tsbImportResource, _tsmiImportResource);
            AddCommand(Constants.COMMAND_REFRESH_RESOURCE, RefreshResourceExecuteCommand, RefreshResourceUpdateCommand, _tsmiRefreshResource);
            AddCommand(Constants.COMMAND_PUBLISH_METADATA, PublishMetadataExecuteCommand, PublishMetadataUpdateCommand, _tsbPublishMetadata, _tsmiPublishMetadata);
            AddCommand(Constants.COMMAND_PRINT_METADATA, PrintMetadataExecuteCommand, PrintMetadataUpdateCommand, _tsbPrintMetadata);
            AddCommand(Constants.COMMAND_MORE_METADATA, MoreMetadataExecuteCommand, MoreMetadataUpdateCommand, _tsbMoreMetadata);

            // The folder shortcuts kept in the configuration are connected again.
            ResourceStorageDescriptor local = _resourceStorageManager.GetDescriptor("Local");
            if (local != null)
            {
                _localNode = new ResourceStorageDescriptorTreeNode(local);
                _localNode.Text = local.DisplayName;
                if (local.RegisteredStorageSet != null && local.RegisteredStorageSet.RegisteredStorage != null)
                {
                    foreach (RegisteredStorage registered in local.RegisteredStorageSet.RegisteredStorage)
                    {
                        IResourceStorage storage = _resourceStorageManager.CreateResourceStorage(local);
                        storage.Parameters = new Dictionary<string, string>();
                        if (registered.Parameter != null)
                            foreach (Parameter parameter in registered.Parameter)
                                storage.Parameters[parameter.Name] = parameter.Value;
                        storage.ResourceStorageConnected += new ResourceStorageEventHandler(OnResourceStorageConnected);
                        storage.ResourceStorageToBeDisconnected += new ResourceStorageEventHandler(OnResourceStorageToBeDisconnected);
                        if (storage.Connect() == ResourceStorageState.Connected)
                            ((ResourceStorageTreeNode)_resourceNodeDictionary[storage.RootResource.Identifer.FullPath]).StorageEntry = registered;
                    }
                }
            }

            ResourceStorageDescriptor session = _resourceStorageManager.GetDescriptor("MapSession");
            _currentDrawingNode = new ResourceStorageDescriptorTreeNode(session);
            _currentDrawingNode.Text = session.DisplayName;
            _mapSessionResourceStorage = _resourceStorageManager.CreateResourceStorage(session);
            _mapSessionResourceStorage.ResourceStorageConnected += new ResourceStorageEventHandler(OnResourceStorageConnected);
            _mapSessionResourceStorage.ResourceStorageToBeDisconnected += new ResourceStorageEventHandler(OnResourceStorageToBeDisconnected);

            _bInitialized = true;
            // Builds the stylesheet list and the template menu for the current standard.
            OnMetadataStandardChanged(this, EventArgs.Empty);
            _mapSessionResourceStorage.Connect();

            unsafe
            {
                _pEventReactor = MetadataViewerEventHandler.Create(this);
            }
            UpdateCommands();
            return true;
        }

        private void AddCommand(string name, CommandHandler execute, CommandHandler update, params ToolStripItem[] items)
        {
            Command command = _commandManager.Add(new Command(name, execute, update));
            foreach (ToolStripItem item in items)
                command.Bind(item);
        }

        /// <summary>A node picked in either tree becomes the selection: its metadata (made when it has none) is shown.</summary>
        private void _resourceTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (!_bInitialized)
                return;
            using (WaitCursor c = new WaitCursor())
            {
                _currentSelectedNode = e.Node;
                UpdateMetadataBrowser(CreateFirstMetadataBrowser());
                UpdateCommands();
            }
        }

        /// <summary>
        /// Imports a metadata file (one an export wrote) onto the resource selected in the drawing's tree, else onto the
        /// drawing: opened directly, the file's metadata replaces the resource's in each standard it holds; appended,
        /// it is taken only in the standards the resource has none of. The standards taken are listed afterwards
        /// unless the user chose not to see that list again.
        /// </summary>
        private void ImportMetadataExecuteCommand(Command cmd)
        {
            ResourceTreeNode node = _currentSelectedNode as ResourceTreeNode;
            if (node == null || node.TreeView != _tvCurrentProject)
                node = _currentProjectNode;
            if (node == null)
                return;

            string file;
            using (OpenFileDialog dlg = new OpenFileDialog())
            {
                dlg.Filter = ResourceMgr.Instance.GetString("MetadataViewer.ImportMetadata.Filter");
                if (dlg.ShowDialog() != DialogResult.OK)
                    return;
                file = dlg.FileName;
            }
            bool directOpen;
            using (ImportResourceDialog importDlg = new ImportResourceDialog())
            {
                if (importDlg.ShowDialog() != DialogResult.OK)
                    return;
                directOpen = importDlg.IsDirectOpen;
            }

            Resource.Resource resource = node.Source;
            IResourceStorage storage = resource.Storage;
            List<string> imported = new List<string>();
            try
            {
                MetadataStorage metadataFile = MetadataStorage.Load(file);
                foreach (string standard in metadataFile.Standards)
                {
                    if (directOpen || storage.GetResourceMetadata(resource.Identifer, standard, resource.Type) == null)
                    {
                        storage.SetResourceMetadata(resource.Identifer, metadataFile.GetMetadata(standard), resource.Type);
                        imported.Add(node.Text + " (" + standard + ")");
                    }
                }
            }
            catch (System.Exception ex)
            {
                MetadataViewerUtils.ReportManagedException(ex);
                return;
            }

            if (_isShowImportMetadataInfo)
            {
                using (ImportMetadataInfoDialog info = new ImportMetadataInfoDialog(imported))
                {
                    info.ShowDialog();
                    _isShowImportMetadataInfo = info.IsShowAgain;
                }
            }
            if (node == _currentSelectedNode)
                UpdateMetadataBrowser(storage.GetResourceMetadata(resource.Identifer, _metadataService.Standard, resource.Type));
            UpdateCommands();
        }

        /// <summary>Lets go of the document reactor.</summary>
        private unsafe void ReleaseNativeResources()
        {
            if (_pEventReactor != null)
            {
                MetadataViewerEventHandler.Delete(_pEventReactor);
                _pEventReactor = null;
            }
        }
    }
}
