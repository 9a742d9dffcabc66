/*
 * Runs one shared schema-editing dialog. Static factory methods reuse a single form, record the
 * provider kind, wrap native capability and schema pointers as managed objects, and rebuild a tree
 * whose root is a DataStore item over the schema collection. Changing the selection goes through
 * BeforeSelect, which commits the open detail panel via CheckDialog, then AfterSelect, which
 * refreshes the toolbar and asks the action manager to show an edit panel in the right-hand
 * workspace. Toolbar buttons and context-menu entries create named actions ("new", "edit",
 * "delete", imports, export) on the selected node's item. Apply and OK ask for confirmation,
 * commit the open panel, raise Apply and then read IsApplied; provider type, name, capabilities
 * and culture are static and shared across uses.
 */
namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using System.Globalization;
	using System.IO;
	using System.Text;
	using OSGeo.FDO.Commands.SpatialContext;
	using System.Windows.Forms;
	using Autodesk.AutoCAD.ApplicationServices;
	using Autodesk.AutoCAD.DatabaseServices;

	using Autodesk.Windows;
	using OSGeo.FDO;
	using OSGeo.FDO.Commands.Schema;
	using OSGeo.FDO.Connections.Capabilities;
	using OSGeo.FDO.Expression;
	using OSGeo.FDO.Schema;
	using System.Collections.Generic;
	using System.Collections.Specialized;

	/// <summary>
	/// Summary description for SchemaEditorForm.
	/// </summary>
	public class SchemaEditorForm : System.Windows.Forms.Form
	{
        /// <summary>
        /// _spatialContext and _spatialContextValue are parallel lists. Entry i of each holds one
        /// key and its value from the NameValueCollection passed to EditSchemaInstance, in that
        /// collection's key order.
        /// </summary>
        private System.Collections.Generic.List<string> _spatialContext = new System.Collections.Generic.List<string>();
        private System.Collections.Generic.List<string> _spatialContextValue = new System.Collections.Generic.List<string>();
		private string _datastoreName = "";

        /// <summary>
        /// Fallback panel that ShowDetail shows when no node is selected. It is passed by ref to
        /// DisplayDialog, which may replace the reference with a Welcome panel or with a reused
        /// parked control.
        /// </summary>
        private BaseControl blankPanel = new BaseControl();

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ToolStrip toolStrip;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button applyButton;
		private System.Windows.Forms.SplitContainer splitContainer;
		private ItemTreeView treeViewSchemas;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ToolStripButton toolStripButtonImportXMLFile;
		private System.Windows.Forms.ToolStripButton toolStripButtonSaveSchemaFile;
		private System.Windows.Forms.ToolStripButton toolStripButtonNewSchema;
		private System.Windows.Forms.ImageList imageListNodes;
		private System.Windows.Forms.ContextMenuStrip contextMenu;
		private System.Windows.Forms.ToolStripButton toolStripButtonNewClass;
		private System.Windows.Forms.ToolStripButton toolStripButtonNewProperty;
		private System.Windows.Forms.Button helpButton;
		private System.Windows.Forms.Button cancelButton;
		private System.Windows.Forms.Button okButton;

		private bool isCreateRdbms = false;
		/// <summary>
		/// The Apply event handler sets this through the public IsApplied setter. applyButton_Click
		/// and okButton_Click read it right after raising Apply, and CheckDialog clears it after a
		/// successful commit.
		/// </summary>
		private bool isApplied = false;

        private SchemaEditorMode _editorMode;
		/// <summary>
		/// These flags let ShowDetail ignore selection events raised while a panel is being removed
		/// or while updateTreeView rebuilds nodes. _toExpand and _displayPanel record which item
		/// the rebuild should open, and _dlgDisplayed limits it to one edit panel per rebuild.
		/// </summary>
		private bool _isRemoveUserControl = false;
		private bool _isUpdateTreeView = false;
		private Item _toExpand = null;
		private bool _displayPanel = false;
		private bool _dlgDisplayed = false;

		/// <summary>
		/// Set to true only while SetUnmanagedSchma builds the tree from native collections.
		/// </summary>
		internal static bool ViewSchema;

		/// <summary>
		/// Static, so the provider kind from the most recent factory call applies to the whole form
		/// and to static helpers such as QueryLimit.
		/// </summary>
		private static FdoProviderType _providerType = FdoProviderType.SchemaFile;
        private static string providerName = null;
		private static SchemaEditorForm _instance = null;
		/// <summary>
		/// Each SetManagedCapabilities call replaces this. Until the first call it wraps no
		/// provider capabilities at all.
		/// </summary>
		private static Capabilities ControlCapabilities = new Capabilities(null, null, null);

		/// <summary>
		/// GetProviderType maps provider names onto these values, and SchemaFile is the fallback
		/// for any name it does not recognise.
		/// </summary>
		public enum FdoProviderType { Oracle, Shp, Sdf, Sqlite, SqlServer, MySql, ArcSDE, SchemaFile, SQLServerSpatial };

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

	#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SchemaEditorForm));
			this.toolStrip = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonImportXMLFile = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonSaveSchemaFile = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonNewSchema = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonNewClass = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonNewProperty = new System.Windows.Forms.ToolStripButton();
			this.panel1 = new System.Windows.Forms.Panel();
			this.helpButton = new System.Windows.Forms.Button();
			this.okButton = new System.Windows.Forms.Button();
			this.cancelButton = new System.Windows.Forms.Button();
			this.applyButton = new System.Windows.Forms.Button();
			this.splitContainer = new System.Windows.Forms.SplitContainer();
			this.imageListNodes = new System.Windows.Forms.ImageList(this.components);
			this.panel2 = new System.Windows.Forms.Panel();
			this.label1 = new System.Windows.Forms.Label();
			this.contextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.treeViewSchemas = new ItemTreeView();
			this.toolStrip.SuspendLayout();
			this.panel1.SuspendLayout();
			this.splitContainer.Panel1.SuspendLayout();
			this.splitContainer.SuspendLayout();
			this.panel2.SuspendLayout();
			this.SuspendLayout();
			// 
			// toolStrip
			// 
			this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonImportXMLFile,
            this.toolStripButtonSaveSchemaFile,
            this.toolStripButtonNewSchema,
            this.toolStripButtonNewClass,
            this.toolStripButtonNewProperty});
			resources.ApplyResources(this.toolStrip, "toolStrip");
			this.toolStrip.Name = "toolStrip";
			this.toolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
			// 
			// toolStripButtonImportXMLFile
			// 
			resources.ApplyResources(this.toolStripButtonImportXMLFile, "toolStripButtonImportXMLFile");
			this.toolStripButtonImportXMLFile.Name = "toolStripButtonImportXMLFile";
			this.toolStripButtonImportXMLFile.Click += new System.EventHandler(this.toolStripButtonLoadSchemaFile_Click);
			// 
			// toolStripButtonSaveSchemaFile
			// 
			resources.ApplyResources(this.toolStripButtonSaveSchemaFile, "toolStripButtonSaveSchemaFile");
			this.toolStripButtonSaveSchemaFile.Name = "toolStripButtonSaveSchemaFile";
			this.toolStripButtonSaveSchemaFile.Click += new System.EventHandler(this.toolStripButtonSaveSchemaFile_Click);
			// 
			// toolStripButtonNewSchema
			// 
			resources.ApplyResources(this.toolStripButtonNewSchema, "toolStripButtonNewSchema");
			this.toolStripButtonNewSchema.Name = "toolStripButtonNewSchema";
			this.toolStripButtonNewSchema.Click += new System.EventHandler(this.toolStripButtonNewSchema_Click);
			// 
			// toolStripButtonNewClass
			// 
			resources.ApplyResources(this.toolStripButtonNewClass, "toolStripButtonNewClass");
			this.toolStripButtonNewClass.Name = "toolStripButtonNewClass";
			this.toolStripButtonNewClass.Click += new System.EventHandler(this.toolStripButtonNewClass_Click);
			// 
			// toolStripButtonNewProperty
			// 
			resources.ApplyResources(this.toolStripButtonNewProperty, "toolStripButtonNewProperty");
			this.toolStripButtonNewProperty.Name = "toolStripButtonNewProperty";
			this.toolStripButtonNewProperty.Click += new System.EventHandler(this.toolStripButtonNewProperty_Click);
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.helpButton);
			this.panel1.Controls.Add(this.okButton);
			this.panel1.Controls.Add(this.cancelButton);
			this.panel1.Controls.Add(this.applyButton);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// helpButton
			// 
			resources.ApplyResources(this.helpButton, "helpButton");
			this.helpButton.Name = "helpButton";
			this.helpButton.UseVisualStyleBackColor = true;
			this.helpButton.Click += new System.EventHandler(this.helpButton_Click);
			// 
			// okButton
			// 
			resources.ApplyResources(this.okButton, "okButton");
			this.okButton.Name = "okButton";
			this.okButton.UseVisualStyleBackColor = true;
			this.okButton.Click += new System.EventHandler(this.okButton_Click);
			// 
			// cancelButton
			// 
			resources.ApplyResources(this.cancelButton, "cancelButton");
			this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cancelButton.Name = "cancelButton";
			this.cancelButton.UseVisualStyleBackColor = true;
			this.cancelButton.Click += new System.EventHandler(this.dismissButton_Click);
			// 
			// applyButton
			// 
			resources.ApplyResources(this.applyButton, "applyButton");
			this.applyButton.Name = "applyButton";
			this.applyButton.UseVisualStyleBackColor = true;
			this.applyButton.Click += new System.EventHandler(this.applyButton_Click);
			// 
			// splitContainer
			// 
			this.splitContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.splitContainer, "splitContainer");
			this.splitContainer.Name = "splitContainer";
			// 
			// splitContainer.Panel1
			// 
			this.splitContainer.Panel1.Controls.Add(this.treeViewSchemas);
			this.splitContainer.Panel1.Controls.Add(this.panel2);
			// 
			// imageListNodes
			// 
			this.imageListNodes.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListNodes.ImageStream")));
			this.imageListNodes.TransparentColor = System.Drawing.Color.Transparent;
			this.imageListNodes.Images.SetKeyName(0, "schema.ico");
			this.imageListNodes.Images.SetKeyName(1, "concrete_class");
			this.imageListNodes.Images.SetKeyName(2, "feature_source_feature_data_14x14.ico");
			this.imageListNodes.Images.SetKeyName(3, "geometry_property");
			this.imageListNodes.Images.SetKeyName(4, "data_property.ico");
			this.imageListNodes.Images.SetKeyName(5, "object_property");
			this.imageListNodes.Images.SetKeyName(6, "association_property");
			this.imageListNodes.Images.SetKeyName(7, "attribute_table.ico");
			// 
			// panel2
			// 
			this.panel2.Controls.Add(this.label1);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// contextMenu
			// 
			this.contextMenu.Name = "contextMenu";
			resources.ApplyResources(this.contextMenu, "contextMenu");
			// 
			// treeViewSchemas
			// 
			resources.ApplyResources(this.treeViewSchemas, "treeViewSchemas");
			this.treeViewSchemas.ImageList = this.imageListNodes;
			this.treeViewSchemas.Name = "treeViewSchemas";
			this.treeViewSchemas.MouseClick += new System.Windows.Forms.MouseEventHandler(this.treeViewSchemas_MouseClick);
			this.treeViewSchemas.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewSchemas_AfterSelect);
			this.treeViewSchemas.BeforeSelect += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeViewSchemas_BeforeSelect);
			// 
			// SchemaEditorForm
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.cancelButton;
			this.Controls.Add(this.splitContainer);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.toolStrip);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SchemaEditorForm";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.SchemaEditorForm_Load);
			this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.SchemaEditorForm_HelpRequested);
			this.toolStrip.ResumeLayout(false);
			this.toolStrip.PerformLayout();
			this.panel1.ResumeLayout(false);
			this.splitContainer.Panel1.ResumeLayout(false);
			this.splitContainer.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panel2.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}//InitializeComponent()
	#endregion

		/// <summary>
		///  This function is to test whether the schema collection is not initialized and the provider is an RDBMS provider
		///  This is because in RDBMS, when creating the first schema, the user is permitted to specify the schema name, but when creating a second one, this
		///  cannot be edited.  So this function is to determine when we need to disable user input of the schema name.
		/// </summary>
		public bool IsCreateRdbms
		{
			get 
			{
				return this.isCreateRdbms;
			}

			set
			{
				this.isCreateRdbms = value;
			}
		}

		public bool IsApplied
		{
			get
			{
				return this.isApplied;
			}

			set
			{
				this.isApplied = value;
			}
		}

		public static FdoProviderType ProviderType
		{
			get
			{
				return _providerType;
			}
		}

        public SchemaEditorMode EditorMode
        {
            get { return _editorMode; }
        }

        /// <summary>
        /// ToArray returns a new array on each read, so callers cannot change the stored lists
        /// through it.
        /// </summary>
        public string[] SpatialContext
        {
            get
            {
                return _spatialContext.ToArray();
            }
        }

        public string[] SpatialContextValue
        {
            get
            {
                return _spatialContextValue.ToArray();
            }
        }

        public string DatastoreName
        {
            get
            {
               return  _datastoreName;
            }

        }

		public static Capabilities ProviderCapabilities
		{
			get
			{
				return ControlCapabilities;
			}
		}

		/// <summary>
		/// Raised by Apply and OK only after the open panel has committed. Handlers report success
		/// by setting IsApplied.
		/// </summary>
		public event EventHandler Apply;

		private static CultureInfo _currentCulture = null;

		public static CultureInfo CurrentCulture
		{
			get
			{
				// Worked out on first access and cached in a static field, so later reads never
				// touch the registry again.
				if (_currentCulture == null)
				{
					try
					{
						string registeryKey = HostApplicationServices.Current.RegistryProductRootKey;
						// Takes the text after the last ':' in the product registry root key,
						// reads it as hexadecimal and uses it as a culture identifier. For
						// example, a suffix "1A" gives 26. With no ':', LastIndexOf returns -1 and
						// the whole key is parsed. Any parse or culture failure falls through to
						// the thread's current culture.
						int slashPos = registeryKey.LastIndexOf(':');
						int intlId = System.Convert.ToInt32("0x" + registeryKey.Substring(slashPos + 1), 16);
						_currentCulture = new CultureInfo(intlId);
					}
					catch (System.Exception)
					{
						// Use default culture
						_currentCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
					}
				}
				return _currentCulture;
			}
		}

        private bool _clickYes = true;

		private SchemaEditorForm()
		{
			// Sets both the formatting and the UI culture of the calling thread before
			// InitializeComponent, so ApplyResources loads the designer resources for that
			// culture.
			if (SchemaEditorForm.CurrentCulture != null)
			{
				System.Threading.Thread.CurrentThread.CurrentCulture = SchemaEditorForm.CurrentCulture;
				System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture;
			}

			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			this.Icon = Autodesk.Gis.Map.ToolUtils.Icons.MapIcon;
		}//SchemaEditorForm()

		/// <summary>
		/// Lazily created singleton. Each factory below reuses the same form and overwrites its
		/// state.
		/// </summary>
		public static SchemaEditorForm Instance()
		{
			if (_instance == null)
			{
				_instance = new SchemaEditorForm();
			}
			return _instance;
		}//Instance()

		/// <summary>
		/// Opens the form on a live provider connection. The steps run in this order: provider
		/// type, edit mode, capabilities, spatial contexts, then the schema tree, and finally
		/// selection of the target element.
		/// </summary>
		public static SchemaEditorForm EditSchemaInstance(string providerName,
			IntPtr schemaCollection,
			IntPtr schemaMappingCollection,
            IntPtr schemaCapabilities,
			IntPtr geometryCapabilities,
            IntPtr connectionCapabilities, NameValueCollection lstSpatialContxt, string targetElement, string datastoreName)
		{
			if (_instance == null)
			{
				_instance = new SchemaEditorForm();                
			}

			// Only this factory re-enables the detail area. The other factories leave
			// Panel2.Enabled as it already was.
			_instance.splitContainer.Panel2.Enabled = true;

			Item.InitializeItemMapping();
			_instance._datastoreName = datastoreName;
			_instance.SetProvider(providerName);
			_instance._editorMode = SchemaEditorMode.Edit_Schema_Mode;

			// Capabilities must be set before the schema is loaded. InitSchemaTreeView can force
			// SupportsSchemaModification on for an empty or newly added collection, and replacing
			// the capabilities afterwards would undo that.
			_instance.SetUnmanagedCapabilities(connectionCapabilities,schemaCapabilities,geometryCapabilities);

            _instance._spatialContext.Clear();
            _instance._spatialContextValue.Clear();
			// The lists are refilled in AllKeys order. A key holding several values gets them
			// comma-joined by the NameValueCollection indexer.
			foreach (string xyKey in lstSpatialContxt.AllKeys)
			{
                _instance._spatialContext.Add(xyKey);
                _instance._spatialContextValue.Add(lstSpatialContxt[xyKey]);
			}

			_instance.SetUnmanagedSchma(schemaCollection,schemaMappingCollection);

			// targetElement is a dot-separated path of node names below the root, for example
			// "S1.Parcels". A null or unmatched path leaves whatever selection the tree build
			// made.
			ItemTreeNode targetNode = _instance.GetNodeFromElementNames(targetElement);
			if (null != targetNode) 
			{
                _instance.treeViewSchemas.SelectedNode = targetNode;
			}
			return _instance;
		}//EditSchemaInstance()

        public static SchemaEditorForm ReverseEngineerInstance(string providerName,
            IntPtr schemaCollection,
            IntPtr schemaMappingCollection)
		{
			if (_instance == null)
			{
				_instance = new SchemaEditorForm();
			}

			

			Item.InitializeItemMapping();
			_instance.SetProvider(providerName);
			_instance._editorMode = SchemaEditorMode.ReverseEngineering_Mode;
			// No provider capabilities are given in this mode. The schema load below can still
			// switch modification on for a new collection.
			_instance.SetManagedCapabilities(null,null,null);

            _instance._spatialContext.Clear();
            _instance._spatialContextValue.Clear();

			_instance.SetUnmanagedSchma(schemaCollection,schemaMappingCollection);

			return _instance;
		}//ReverseEngineerInstance()
      

        public static SchemaEditorForm EditSchemaFileInstance(IntPtr schemaCollection)
		{
			if (_instance == null)
			{
				_instance = new SchemaEditorForm();
			}


			Item.InitializeItemMapping();			
			// Sets the static type directly rather than through SetProvider, so ProviderName keeps
			// its last value.
			_providerType = FdoProviderType.SchemaFile;
            _instance._editorMode =  SchemaEditorMode.Edit_SchemaFile_Mode;
			_instance.SetManagedCapabilities(null,null,null);

            _instance._spatialContext.Clear();
            _instance._spatialContextValue.Clear();

			// No mapping collection is passed, so the DataStore root is built with a null mapping
			// collection.
			_instance.SetManagedSchema(OSGeo.FDO.ObjectFactory.CreateFeatureSchemaCollection(schemaCollection, false), null);
			return _instance;
		}//EditSchemaFileInstance()



		private void SetUnmanagedCapabilities(IntPtr connectionCapabilitiesPtr, IntPtr schemaCapabilitiesPtr, IntPtr geometryCapabilitiesPtr)
		{
            SetManagedCapabilities(
                OSGeo.FDO.ObjectFactory.CreateIConnectionCapabilities(connectionCapabilitiesPtr, false),
                OSGeo.FDO.ObjectFactory.CreateISchemaCapabilities(schemaCapabilitiesPtr, false), 
                OSGeo.FDO.ObjectFactory.CreateIGeometryCapabilities(geometryCapabilitiesPtr,  false));
		}
		
		/// <summary>
		/// Wraps both native collections and builds the tree while ViewSchema is true, then sets it
		/// back to false.
		/// </summary>
		private void SetUnmanagedSchma(IntPtr inputSchemaCollectionsPtr, IntPtr inputSchemaMappingCollectionsPtr)
		{
			SchemaEditorForm.ViewSchema = true;
            SetManagedSchema(OSGeo.FDO.ObjectFactory.CreateFeatureSchemaCollection(inputSchemaCollectionsPtr, false), OSGeo.FDO.ObjectFactory.CreatePhysicalSchemaMappingCollection(inputSchemaMappingCollectionsPtr, false));
			SchemaEditorForm.ViewSchema = false;
		}

        /// <summary>
        /// Compares the lower-cased local part of the provider name against fixed names. Equals
        /// needs an exact match, so "SQLServerSpatial" lowers to "sqlserverspatial" and reaches its
        /// own branch instead of the "sqlserver" one. Any other name returns SchemaFile.
        /// </summary>
        public static FdoProviderType GetProviderType(string providerName)
		{
			OSGeo.FDO.ClientServices.ProviderNameTokens tokens = new OSGeo.FDO.ClientServices.ProviderNameTokens(providerName);	
			string providerType = tokens.GetLocalName().ToLower();

			if (providerType.Equals("arcsde"))
			{
				return FdoProviderType.ArcSDE;
			}
			if (providerType.Equals("mysql"))
			{
				return FdoProviderType.MySql;
			}
			if (providerType.Equals("oracle"))
			{
				return FdoProviderType.Oracle;
			}
			if (providerType.Equals("sdf"))
			{
				return FdoProviderType.Sdf;
			}
			if (providerType.Equals("sqlite"))
			{
				return FdoProviderType.Sqlite;
			}
			if (providerType.Equals("shp"))
			{
				return FdoProviderType.Shp;
			}
			if (providerType.Equals("sqlserver"))
			{
				return FdoProviderType.SqlServer;
			}
            if (providerType.Equals("sqlserverspatial"))
            {
                return FdoProviderType.SQLServerSpatial;
            }

			return FdoProviderType.SchemaFile;
		}


		/// <summary>
		/// Replaces the shared static capabilities. Apply and OK are enabled only when the provider
		/// reports that it supports schema modification.
		/// </summary>
		private void SetManagedCapabilities(IConnectionCapabilities connectionCapabilities,
			ISchemaCapabilities schemaCapabilities, IGeometryCapabilities geometryCapabilities)
		{
			ControlCapabilities = new Capabilities(connectionCapabilities, schemaCapabilities, geometryCapabilities);

			this.applyButton.Enabled = ControlCapabilities.SupportsSchemaModification;
			this.okButton.Enabled = ControlCapabilities.SupportsSchemaModification;
		}

		private void SetManagedSchema(FeatureSchemaCollection inputSchemaCollections, PhysicalSchemaMappingCollection inputSchemaMappingCollections)
		{
			InitSchemaTreeView(inputSchemaCollections, inputSchemaMappingCollections);			
		}

		/// <summary>
		/// Stores the name statically, so ProviderName and the derived _providerType stay in step
		/// for later static readers.
		/// </summary>
		private void SetProvider(string providerName)
		{            
			SchemaEditorForm.providerName = providerName;
            _providerType = GetProviderType(providerName);            
		}

        public static string ProviderName
        {
            get
            {
                return providerName;
            }

            set
            {
                SchemaEditorForm.providerName = value;
            }
        }

		private void InitSchemaTreeView(FeatureSchemaCollection schemaCollection, 
										PhysicalSchemaMappingCollection schemaMappingCollection)
		{
			// The workspace is emptied and the parked control forgotten before rebuilding. This
			// means DisplayDialog cannot reuse a control from the previous tree.
			this.workspace.Controls.Clear();
			this.deletedControl = null;
			this.treeViewSchemas.SelectedNode = null;
			this.treeViewSchemas.Nodes.Clear();

			// A missing or empty collection counts as new, and so does one whose first schema is
			// in the Added state once resetUsed has masked it. In those cases modification is
			// forced on and Apply and OK are enabled, whatever the provider reported. Only the
			// first schema is checked.
			if ((schemaCollection == null) || (schemaCollection.Count == 0))
			{
				ControlCapabilities.SupportsSchemaModification = true;
				applyButton.Enabled = true;
				okButton.Enabled = true;
			}
            else if ((schemaCollection.Count != 0) &&
                    SchemaElementStateExHelper.resetUsed(((SchemaElement)schemaCollection[0]).ElementState) == SchemaElementState.SchemaElementState_Added
                )
            {
				ControlCapabilities.SupportsSchemaModification = true;
				applyButton.Enabled = true;
				okButton.Enabled = true;
			}//else if

			// A null collection returns here with an empty tree, and no DataStore root is built.
			if (schemaCollection == null)
			{
				schemaCollection = new FeatureSchemaCollection(null);
				return;
			}

            // The DataStore root wraps both collections. CurrentSchemaCollection and
            // ReturnedPhysicalSchemaMappingCollection later cast this root item back to them.
            DataStore dataStore = new DataStore(null, LocalizedStrings.GetString("MainForm.RootNodeName"), "", schemaCollection, schemaMappingCollection);
            InternalRootItem = dataStore;
            InternalRootNode = dataStore.CreateTreeNode();
            this.treeViewSchemas.Nodes.Add(InternalRootNode);
            // Passing the root item as toExpand makes redrawTree select the root node. With
            // displayPanel true, that selection also opens the root's panel.
            updateTreeView(InternalRootNode, InternalRootNode.Item, true);                      
		}//InitSchemaTreeView()
		
		/// <summary>
		/// Shows a task dialog loaded from a XAML resource and maps its result onto _clickYes. 1001
		/// sets it to true and 1002 sets it to false. Any other result returns early, leaving the
		/// true value assigned at the start.
		/// </summary>
		private void Notification()
		{
			_clickYes = true;
            TaskDialog dlg = TaskDialog.CreateFromFile(new System.Uri("/Autodesk.Map.TaskDialogs;component/TaskDialogs.xaml", System.UriKind.RelativeOrAbsolute), "SchemaEditor.ApplyOkNotification", null);
			int toggle = dlg.Show(this);
			
			switch (toggle)
			{
				case 1001:
				{
					_clickYes = true;
					break;
				}
				case 1002:
				{
					_clickYes = false;				
					break;
				}
				default:
					return;
			}
		}	
	
		/// <summary>
		/// Confirm, then commit the open panel, then raise Apply. The form stays open whatever the
		/// result.
		/// </summary>
		private void applyButton_Click(object sender, System.EventArgs e)
		{
			Notification();
			if ( !_clickYes )
			{
				return;
			}

			if (!CheckDialog())
			{
				return;
			}

			// With no Apply subscriber, nothing is applied and the toolbar is left unchanged.
			if (Apply != null)
			{				
				Apply.Invoke(this,new EventArgs());
				
				if (!this.IsApplied)
				{
					return;
				}

				// After a successful apply, creating new elements is switched off. Only the
				// top-level nodes (the DataStore root) have their items marked as created; child
				// items are not visited.
				this.toolStripButtonNewSchema.Enabled = false;
				this.toolStripButtonNewClass.Enabled = false;
				this.toolStripButtonNewProperty.Enabled = false;

				foreach(ItemTreeNode treeNode in this.treeViewSchemas.Nodes)
				{
					treeNode.Item.IsCreated = true;
				}
				this.Invalidate();

				// For the first schema of a relational store, the open panel's name field is
				// located by the control name "EditName", searching nested controls, and is
				// locked. The flag is then cleared so this runs only once.
				if (isCreateRdbms)
				{
					Control[] ctrlField = this.splitContainer.Panel2.Controls.Find("EditName", true);
					if ((ctrlField != null) && (ctrlField.Length > 0))
					{
						ctrlField[0].Enabled = false;
					}
					this.Invalidate();
					isCreateRdbms = false;
				}
			}
		}//applyButton_Click()

		/// <summary>
		/// Keeps an Ignore result that something else already set; any other result becomes Cancel
		/// before closing.
		/// </summary>
		private void dismissButton_Click(object sender, System.EventArgs e)
		{
			if (this.DialogResult != DialogResult.Ignore)
			{
				this.DialogResult = DialogResult.Cancel;
			}
			this.Close();
		}//dismissButton_Click()

		/// <summary>
		/// Control parked by RemoveUserControl without force. It stays in the workspace until
		/// DisplayDialog either reuses it for a dialog of the same type or clears it.
		/// </summary>
		private BaseControl deletedControl = null;

		public void DisplayDialog(ref BaseControl dialog)
		{
			if (dialog == null)
			{
				dialog = new Welcome(this);
			}

			BaseControl useDialog = dialog;
			// Same type as the parked control: the new dialog's state is cloned into the parked
			// one, which stays on screen. The caller's reference is redirected to it, and the new
			// control is never added.
			if (deletedControl != null && deletedControl.GetType() == dialog.GetType())
			{
				deletedControl.Clone(dialog);
				useDialog = deletedControl;
				dialog = deletedControl;
				return;
			}

			// Different type: the workspace is emptied of the parked control before the new one is
			// docked to fill it.
			if (deletedControl != null)
			{
				RealRemoveUserControl(deletedControl);
			}
			useDialog = dialog;

			ResetErrorMessage();

			useDialog.Dock = DockStyle.Fill;
			this.workspace.Controls.Add(useDialog);
		}//DisplayDialog()

		//Real remove the user control from workspace
		private void RealRemoveUserControl(System.Windows.Forms.UserControl control )
		{
			// Emptying the workspace can move focus and raise selection events. The flag makes
			// ShowDetail ignore them while the whole workspace is cleared.
			_isRemoveUserControl = true;

			this.deletedControl = null;

			// The selected node is captured here and assigned again after the clear, so the tree
			// keeps its selection.
			ItemTreeView tempMCurSelectedTree = m_curSelectedTree;
			ItemTreeNode tempItemTreeNode = (ItemTreeNode)m_curSelectedTree.SelectedNode;

			this.workspace.Controls.Clear();

			m_curSelectedTree = tempMCurSelectedTree ; 
			tempMCurSelectedTree.SelectedNode = tempItemTreeNode;

			this.ResetErrorMessage();

			_isRemoveUserControl = false;

		}//RealRemoveUserControl()
		
		//only to reset error message
		public void ResetErrorMessage()
		{
			
		}//ResetErrorMessage()

		/// <summary>
		/// Warnings and errors both go through the same shared error handler, with this form as
		/// owner.
		/// </summary>
		public void DisplayWarningMessage(string message)
		{

            GMErrorHandler.Instance().HandleError(this,message);
		}
				
		public IGWS Gws
		{
			get
			{
                return null;
			}
		}

		//remove the user control from workspace
		public void RemoveUserControl(BaseControl control, bool force )
		{
			// With force, the control is removed at once. Otherwise its change flags are cleared
			// and it is parked in deletedControl, so it stays visible until the next DisplayDialog
			// decides what to do with it.
			if (force)
			{
				this.RealRemoveUserControl(control);
			}
			else
			{
				control.SetLogicalOrPhysicalChanged (false, false);
				this.deletedControl = control;
			}
		}//RemoveUserControl()

		public void DisplaySuccessMessage(string message)
		{
			
		}


		/// <summary>
		/// removeSchemaNode
		/// for removing tree node and removing item
		/// </summary>
		/// <param name="removeNode"></param>
		public void removeSchemaNode(ItemTreeNode removeNode, bool displayPanel)
		{
			// The item is detached before its node is removed. The search covers only top-level
			// nodes, and a node not found there gives index -1.
			removeNode.Item.Detach();

			int treeNodeIndex = 0;
			int nodeRemoveAt = this.treeViewSchemas.Nodes.IndexOf(removeNode);

			//Decide which index should be selected now?
			if (nodeRemoveAt <= 0)
			{
				treeNodeIndex = 0;
			}
			else
			{
				treeNodeIndex = nodeRemoveAt-1;
			}
			

			//First, remove the node from tree view
			this.treeViewSchemas.Nodes.Remove(removeNode);

			//Then to decide display edit panel or clean the dispaly
			if (this.treeViewSchemas.Nodes.Count > 0)
			{
				// The index never exceeds the removed position minus one, so it is still valid
				// after Remove shrinks the collection.
				ItemTreeNode nextTreeNode = this.treeViewSchemas.Nodes[treeNodeIndex] as ItemTreeNode;
				this.treeViewSchemas.SelectedNode = nextTreeNode;
				
				//Update the tree view
				updateTreeView(nextTreeNode, null, displayPanel);
			}
			else
			{
				// With an empty tree, ShowDetail finds no selection and shows the blank panel.
				ShowDetail();
			}
				
					
		}//removeSchemaNode()

		//update the tree view
		//null is for collapse
		//notNull is for expand
		public void updateTreeView(ItemTreeNode node, Item toExpand, bool displayPanel)
		{
			//To avoid, the two elects will call ShowDetils() twice
			_isUpdateTreeView = true;
			// These fields are read by ShowDetail while the rebuild raises selection events.
			// _dlgDisplayed is reset so one panel may open per rebuild.
			_dlgDisplayed = false;
			_toExpand = toExpand;
			_displayPanel = displayPanel;

			// checkTreeView detaches the items of child nodes named "fake" before Nodes.Clear
			// drops every child node.
			checkTreeView(node);
			node.TreeView.BeginUpdate();                  
			// Children are rebuilt between BeginUpdate and EndUpdate. On an exception, the update
			// is ended and the flag cleared before rethrowing, so the tree does not stay frozen
			// and ShowDetail is not left muted.
			try
			{ 
				node.Nodes.Clear();
				if (toExpand == null)
				{
					// collapse
					redrawTree(node, node.Item);
				}
				else
				{
					// expand
					redrawTree(node, node.Item, toExpand, true, displayPanel);
				}
			}
			catch(System.Exception) 
			{
				node.TreeView.EndUpdate();
				_isUpdateTreeView = false;
				throw;
			}

			node.TreeView.EndUpdate();
			_isUpdateTreeView = false;
		}//updateTreeView()

		/// <summary>
		/// Looks only at direct children. A child whose item has the internal name "fake" is
		/// detached from the item model and its node is removed.
		/// </summary>
		public void checkTreeView(ItemTreeNode node)
		{
			
			foreach(ItemTreeNode child in node.Nodes)
			{
				if (child.Item.InternalName.Equals("fake"))
				{
					child.Item.Detach();
					node.Nodes.Remove(child);
				}
			}//foreach
		}//checkTreeView()

		/// <summary>
		/// Mirrors the item hierarchy into nodes recursively. The node that already holds the
		/// starting item is reused with a refreshed image, and each descendant gets a new node from
		/// CreateTreeNode. Nothing is expanded, selected or renamed.
		/// </summary>
		public void redrawTree(ItemTreeNode node, Item item)
		{
			ItemTreeNode subNode = null;

			if (node.Item.Equals(item))
			{
				node.UpdateImageIndex();
				subNode = node;
			}
			else
			{
				subNode = item.CreateTreeNode();
				node.Nodes.Add(subNode);
			}

			if (item.Children.Length != 0)
			{
				foreach (Item child in item.Children)
				{
					redrawTree(subNode, child);
				}
			}
		}//redrawTree()

		/// <summary>
		/// Same walk as above, but each node's Text and Name are set to the item name.
		/// GetNodeFromElementNames and ExportSchemasToXml match on Name. When the walk reaches
		/// toExpand, it is revealed and may be selected.
		/// </summary>
		public void redrawTree(ItemTreeNode node, Item item, Item toExpand, bool isSelect, bool displayPanel)
		{
			ItemTreeNode subNode = null;

			if (node.Item.Equals(item))
			{
				node.UpdateImageIndex();
				subNode = node;
                subNode.Text = item.Name;
                subNode.Name = item.Name;
			}
			else
			{
				subNode = item.CreateTreeNode();
				
				node.Nodes.Add(subNode);
                subNode.Text = item.Name;
                subNode.Name = item.Name;
			}

			// This runs before the item's children are added, so only its ancestors are expanded,
			// not the node itself.
			if (item.Equals(toExpand))
			{
				expandTreeNode(subNode, isSelect, displayPanel);
			}

			if (item.Children.Length != 0)
			{
				foreach (Item child in item.Children)
				{
					redrawTree(subNode, child, toExpand, isSelect, displayPanel);
				}
			}
		}//redrawTree()


		private void expandTreeNode(ItemTreeNode node, bool isSelect, bool displayPanel)
		{
			for (TreeNode cur = node.Parent; cur != null; cur = cur.Parent)
			{
				cur.Expand();
			}


			if (isSelect)
			{
				// The node is selected only if it can be found again in the schema tree by its key
				// path. Select(displayPanel) passes the panel request on to the tree.
				ItemTreeView tree = GetTreeView(node);

				if (tree != null)
				{
					tree.SelectedNode = node;
					tree.Select(displayPanel);
				}
			}
		}//expandTreeNode()


		/// <summary>
		/// Joins item keys from the top ancestor down to this node. For example, root "DS", schema
		/// "S1" and class "C" give "DS.S1.C".
		/// </summary>
		private string GetKeyPath(ItemTreeNode node, char delimiter)
		{
			StringBuilder path = new StringBuilder(node.Item.Key);

			for (ItemTreeNode p = (ItemTreeNode)node.Parent; p != null; p = (ItemTreeNode)p.Parent)
			{
				path.Insert(0, p.Item.Key + delimiter);
			}

			return path.ToString();
		}//GetKeyPath()

		public ItemTreeView GetTreeView(ItemTreeNode node)
		{
			string keyPath = GetKeyPath(node, '.');

			if (getNodeFromKeyPath(this.treeviewSF, keyPath) != null)
			{
				return treeviewSF;
			}

			return null;
		}//GetTreeView()

        public void updateToolMenu()
		{
			updateToolButtonStatus();
		}//updateToolMenu()

		public void AddFakeTreeNode(ItemTreeNode treenode)
        {
			
		}

		public List<DataStore> getDataStoreList()
		{
			return null;
		}





		/// <summary>
		/// Walks down from the root node, matching each dot-separated segment case-insensitively
		/// against child node Names. The result becomes null as soon as a segment has no match. For
		/// example, "s1.parcels" finds the root's child "S1" and then its child "Parcels". The
		/// root's own name is not part of the path.
		/// </summary>
		private ItemTreeNode GetNodeFromElementNames(string elemNames)
		{
			if (elemNames == null || this.rootNode == null)
			{
				return null;
			}
			string[] pathElements = elemNames.Split('.');
			int i = 0;
			ItemTreeNode node = rootNode;
			while (node != null && i < pathElements.Length)
			{
				ItemTreeNode nextNode = null;
				foreach (ItemTreeNode childNd in node.Nodes)
				{
					if (String.Compare(childNd.Name, pathElements[i],true) == 0)
					{
						nextNode = childNd;
						break;
					}
				}
				node = nextNode;
				i++;
			};
			return node;
		}

		public ItemTreeNode getNodeFromKeyPath(ItemTreeView tree, string path)
		{
			string newPath = path;
			TreeNodeCollection curNodes = tree.Nodes;
			ItemTreeNode curNode = null;
			int pos = -1;
			string searchKey;

			do
			{
				// The path is split at the first '.' on each pass. Keys are compared exactly and
				// case-sensitively against Item.Key.
				pos = newPath.IndexOf(".");
				searchKey = null;

				// The test is pos > 0, so a path starting with '.' is treated as one whole key.
				if (pos > 0)
				{
					searchKey = newPath.Substring(0, pos);
					newPath = newPath.Substring(pos + 1);
				}
				else
				{
					searchKey = newPath;
					newPath = "";
				}

				foreach(ItemTreeNode node in curNodes)
				{
					if (node.Item.Key.Equals(searchKey))
					{
						if (newPath == "")
						{
							return node;
						}
						curNodes = node.Nodes;
						break;
					}//if
				}//foreach
			}
			while( pos > 0);

			// Reached only when no node at the final search level matched, so the result is null.
			return curNode;
		}//getNodeFromKeyPath()

		public ItemTreeNode getNodeFromKeyPath(string path)
		{
			// The root is checked first by comparing the whole path with the root item's own key
			// path.
			if(IsRootPath(path))
			{
				return this.InternalRootNode;
			}	
			ItemTreeNode tmpNode = null;
			if ((tmpNode = getNodeFromKeyPath(this.CurrentSelectedTreeView, path)) != null)
					return tmpNode;
			return tmpNode;
		}//getNodeFromKeyPath()


		private bool IsRootPath(string path)
		{
			bool ret = false;
			// String.Compare here is culture-sensitive and case-sensitive.
			if(this.InternalRootNode != null && String.Compare(path,this.InternalRootNode.Item.GetKeyPath('.')) == 0)
			{
				ret = true;
			}
			return ret;
		}


		public void DisplayErrorMessage(string message)
		{
			GMErrorHandler.Instance().HandleError(this, message);
		}

		/// <summary>
		/// Commits the open panel if it has changes, and returns false only when that commit fails.
		/// Callers use false to cancel a selection or skip an action. After a successful commit, or
		/// when there was nothing to commit, the panel is parked rather than removed, and IsApplied
		/// is cleared after a commit.
		/// </summary>
		public bool CheckDialog()
		{
			// The selected node is captured here and reassigned at the end of the method.
			ItemTreeNode tempItemTreeNode = (ItemTreeNode)m_curSelectedTree.SelectedNode;
			ItemTreeView tempMCurSelectedTree = m_curSelectedTree; 
			
			bool bOK = true;

			if (this.workspace.Controls.Count > 0)
			{
				BaseControl control = (BaseControl)workspace.Controls[0];

				if (control.IsChanged)
				{
					if (!control.Commit())
					{
						bOK = false;
					}
					else
						{
						this.RemoveUserControl(control , false);						
						this.IsApplied = false;
					}
				}//if
				else
				{
					this.RemoveUserControl(control , false);				
				}
			}//if
			
			m_curSelectedTree = tempMCurSelectedTree ; 
			m_curSelectedTree.SelectedNode = tempItemTreeNode;

			return bOK;
		}//CheckDialog()

		private void ShowDetail()
		{
			ItemTreeNode selNode = (ItemTreeNode)m_curSelectedTree.SelectedNode;

			if (selNode != null)
			{
				// Panel2 is the same panel as workspace. If the shown panel already edits the
				// selected item, nothing is rebuilt.
				if (this.splitContainer.Panel2.Controls.Count != 0)
				{
					// Don't display the same panel.
					BaseControl dialog = (BaseControl)this.workspace.Controls[0];
					if (dialog.SourceItem != null && dialog.SourceItem.Equals(selNode.Item))
					{
						return;
					}
				}

				if (_isRemoveUserControl)
				{
					return;
				}

				// During updateTreeView, a panel may open only for the item being expanded, only
				// when displayPanel was requested, and only once per rebuild.
				if (_isUpdateTreeView)
				{
					if (_toExpand == null)
					{
						return;
					}

					if (!_toExpand.Equals(selNode.Item))
					{
						return;
					}

					if (!_displayPanel)
					{
						return;
					}

					if (_dlgDisplayed)
					{
						return;
					}

				}

				// The flag is set before the action runs, so further selection events in the same
				// rebuild return early.
				_dlgDisplayed = true;
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("edit", this, selNode.Item, selNode);
				act.Execute();
			}//if
			else
			{
				DisplayDialog(ref blankPanel);
			}//else

		}//ShowDetail()

		/// <summary>
		/// Runs only after BeforeSelect has let the change through. It refreshes toolbar state and
		/// then shows the new node's panel.
		/// </summary>
		private void treeViewSchemas_AfterSelect(object sender, TreeViewEventArgs e)
		{
			updateToolMenu();
            updateToolButtonStatus();
			ShowDetail();
		}//treeViewSchemas_AfterSelect()

		/// <summary>
		/// Bits 4, 2 and 1 stand for New Schema, New Class and New Property. A button is enabled
		/// only if its bit is set and the provider supports modification. For example, a schema
		/// node that already has a class, under a provider without multiple-class support, gets no
		/// bit. With nothing selected, no button changes.
		/// </summary>
		private void updateToolButtonStatus()
		{
            bool sm = ProviderCapabilities.SupportsSchemaModification;

			ItemTreeNode node = (ItemTreeNode)(treeViewSchemas.SelectedNode);

			if(node != null)
			{
				int buttonsToEnable = 0;

				// If this node is a data store node, enable new schema
				// as long as the provider supports multiple schemas or none exists yet
				if (node is DataStoreNode)
				{
                    
					// A store with no schema yet still gets New Schema, even without
					// multiple-schema support.
					if (ControlCapabilities.SupportsMultipleSchema || node.Nodes.Count == 0)
					{
						buttonsToEnable |= 4;
					}
					
					toolStripButtonSaveSchemaFile.Enabled = true;

				}//if
				else if (node is SchemaNode)
				{
                    
					if (ControlCapabilities.SupportMultipleClass || node.Nodes.Count == 0)
					{
						buttonsToEnable |= 2;
					}
					
					toolStripButtonSaveSchemaFile.Enabled = true;
				}//else if
				else if (node is FeatureClassNode)
				{
					buttonsToEnable |= 1;

					toolStripButtonSaveSchemaFile.Enabled = false;

				}//else if
				else
				{
					toolStripButtonSaveSchemaFile.Enabled = false;
				}//else

				DataStore dataStore = (DataStore)((ItemTreeNode)treeViewSchemas.Nodes[0]).Item;
				
				toolStripButtonNewSchema.Enabled = ((buttonsToEnable & 4) > 0)? sm: false;

				toolStripButtonNewClass.Enabled = ((buttonsToEnable & 2) > 0)? sm: false;

				toolStripButtonNewProperty.Enabled = ((buttonsToEnable & 1) > 0)? sm: false;
			}//if
		}//updateToolButtonStatus()


		/// <summary>
		/// This accessor, treeviewSF and m_curSelectedTree all return the one schema tree and
		/// ignore assignments. Only the SelectedNode assignments made through them change state.
		/// </summary>
		public ItemTreeView CurrentSelectedTreeView
		{
			get
			{
				return treeViewSchemas;
			}
			set
			{
			}
		}


		public ItemTreeView treeviewSF
		{
			get
			{
				return treeViewSchemas;
			}
			set
			{
			}
		}

		System.Windows.Forms.Panel workspace
		{
			get
			{
				return splitContainer.Panel2;
			}
		}


		private ItemTreeView m_curSelectedTree
		{
			set
			{
			}
			get
			{
				return treeViewSchemas;
			}
		}

		/// <summary>
		/// Recomputed by the dependency resolver over the current collection each time it is read.
		/// </summary>
		public List<int> ApplySchemaSequence
		{
			get
			{
				return SchemaDependencyResolver.Instance().Sort(this.CurrentSchemaCollection);
			}
		}
		
		public FeatureSchemaCollection CurrentSchemaCollection
		{
			get
			{
				// Needs a root node, so it fails if no non-null collection has been loaded since
				// the form was created.
				ItemTreeNode tempInternalRootNode = this.InternalRootNode;
				DataStore tempInternalRootItem = (DataStore)tempInternalRootNode.Item; 
				FeatureSchemaCollection fsc = (FeatureSchemaCollection)tempInternalRootItem;
				return fsc;
			}
		}

		/// <summary>
		/// Native pointer of the edited collection, for the unmanaged caller.
		/// </summary>
		public IntPtr CurrentSchemaCollectionPointer
		{
			get
			{
				return CurrentSchemaCollection.UnmanagedObject;
			}
		}

		public PhysicalSchemaMappingCollection ReturnedPhysicalSchemaMappingCollection
		{
			get
			{
				ItemTreeNode tempInternalRootNode = this.InternalRootNode;
				DataStore tempInternalRootItem = (DataStore)tempInternalRootNode.Item; 
				PhysicalSchemaMappingCollection psmc = (PhysicalSchemaMappingCollection)tempInternalRootItem;
				return psmc;
			}
		}

		public IntPtr ReturnedPhysicalSchemaMappingCollectionPointer
		{
			get
			{
				return ReturnedPhysicalSchemaMappingCollection.UnmanagedObject;
			}
		}

		private void toolStripButtonSaveSchemaFile_Click(object sender, System.EventArgs e)
		{
			bool enabledXSD = true;
			// At the root, with more than one schema, only XML is offered; otherwise XSD is
			// offered as well.
			if (treeViewSchemas.SelectedNode.Parent == null && CurrentSchemaCollection.Count > 1)
			{
				enabledXSD = false;
			}

			string str = null;
			SaveFileDialog saveDg = new SaveFileDialog();
			if (enabledXSD)
			{
				saveDg.Filter = "XSD Files (*.xsd)|*.xsd|XML files (*.xml)|*.xml";
			}
			else
			{
				saveDg.Filter = "XML files (*.xml)|*.xml";
			}

			DialogResult result = saveDg.ShowDialog();
			if (result == DialogResult.OK)
			{
				str = saveDg.FileName;
				ExportSchemasToXml(str);
			}
		}

		private void treeViewSchemas_MouseClick(object sender, MouseEventArgs e)
		{
			if (e.Button == System.Windows.Forms.MouseButtons.Right)
			{
                // Commits the open panel first. A failed commit means no menu appears.
                if (!CheckDialog())
                {
                    return;
                }
				ItemTreeNode node = (ItemTreeNode)treeviewSF.GetNodeAt(e.X, e.Y);
				// Without schema modification support, right-clicks show no menu.
				if (node != null && ControlCapabilities.SupportsSchemaModification) 
				{
					this.handleContextMenus(treeviewSF, ( ItemTreeNode) node, e);
				}
			}
		}//treeViewSchemas_MouseClick

		private void handleContextMenus(ItemTreeView tree, ItemTreeNode node, MouseEventArgs e)
		{
			// Selecting the node runs BeforeSelect and AfterSelect, which may open that node's
			// panel.
			tree.SelectedNode = node;
			tree.Select();


			bool bOK = true;

			contextMenu.Items.Clear();
			if (this.workspace.Controls.Count > 0)
			{
				BaseControl control = (BaseControl)workspace.Controls[0];
								
				// A panel that still reports changes blocks the menu.
				if (control.IsChanged)
				{
					return;

				}//if
			}//if

			if (bOK)
			{
				string[] supportedActions = node.Item.EnumerateCommands();
				if (supportedActions != null)
				{
					foreach (string action in supportedActions)
					{
						//If the data store node has more than one schema node, we don't add 
						//the new schema node to context menu
                        if (!(node is DataStoreNode) || ControlCapabilities.SupportsMultipleSchema || node.Nodes.Count < 1 || !(action.Equals("Schema.New")))
						{
							//if schema node have more than one class node, we don't add 
							//the new class node to context menu
                            if (!(node is SchemaNode) || ControlCapabilities.SupportMultipleClass || node.Nodes.Count < 1 || !(action.Equals("Class.New")))
							{
								ToolStripMenuItem item = new ToolStripMenuItem();

                                item.Name = action;
                                item.Text = translateMenuText(action);
								item.Click += new System.EventHandler(this.contextMenuItem_Click);

                                // Delete entries are disabled when the node is not removable, or
                                // when its element state passes SchemaElementStateExHelper.test.
                                if (action.Equals("Class.Delete") || action.Equals("Schema.Delete") || action.Equals("Property.Delete"))
                                {
                                    if (node is SchemaNode)
                                    {
                                        SchemaNode tempSchemaNode = (SchemaNode)node;
                                        if (((SchemaNode)node).IsRemoveable)
                                        {
                                            FeatureSchema fs2 = (FeatureSchema)tempSchemaNode.SourceItem;
                                            if (SchemaElementStateExHelper.test(fs2.ElementState))
                                            {
                                                item.Enabled = false;
                                            }
                                        }
                                        else
                                        {
                                            item.Enabled = false;
                                        }
                                    }
                                    else if (node is FeatureClassNode)
                                    {
                                        FeatureClassNode tempFeatClassNode = (FeatureClassNode)node;
                                        if (((FeatureClassNode)node).IsRemoveable)
                                        {
                                            ClassDefinition cd = (ClassDefinition)tempFeatClassNode.SourceItem;

                                            if (SchemaElementStateExHelper.test(cd.ElementState))
                                            {
                                                item.Enabled = false;
                                            }
                                        }
                                        else
                                        {
                                            item.Enabled = false;
                                        }
                                    }
                                    else if (node is PropertyNode)
                                    {
                                        PropertyNode tempPropNode = (PropertyNode)node;
                                        if (((PropertyNode)node).IsRemoveable)
                                        {
                                            PropertyDefinition pd = (PropertyDefinition)tempPropNode.SourceItem;

                                            if (SchemaElementStateExHelper.test(pd.ElementState))
                                            {
                                                item.Enabled = false;
                                            }
                                        }
                                        else
                                        {
                                            item.Enabled = false;
                                        }
                                    }
                                }

								contextMenu.Items.Add(item);

							}//if ( ... )
						}
					}//foreach
				}//if
			}//if

			contextMenu.Show(tree, e.X, e.Y);
		}//handleContextMenus()

        
        /// <summary>
        /// Resource text is used first. If the lookup returns empty, the text is built from
        /// "Prefix.Verb", split at the last '.'. "Class.New" becomes "New Feature Class",
        /// "DataStore.SaveTo" becomes "Save to Data Store", "X.Show" becomes "Show Foreign Data
        /// Store", and "Edit.Foo" becomes "Foo". A command without '.' makes Substring throw.
        /// </summary>
        private string translateMenuText(string command)
		{
            // Special cases for commands, whose keys are not exist in resources.
            string str = LocalizedStrings.GetString(command);
            if (str.CompareTo("") != 0)
            {
                return str;
            }

			string t1 = null;
			string t2 = null;

            int pos = command.LastIndexOf(".");
            switch (command.Substring(0, pos)) 
			{
                case "SF":
					t1 = "Schema File";
					break;
                case "DataResource":
					t1 = "Data Resource";
					break;
                case "DataStore":
					t1 = "Data Store";
					break;
                case "Class":
					t1 = "Feature Class";
					break;
                case "Edit":
					t1 = null;
					break;
				default:
                    t1 = command.Substring(0, pos);
					break;
			}
            switch (command.Substring(pos + 1))
            {
				case "SaveTo":
					t2 = "Save to";
					break;
                case "Show":
                case "Hide":
                    t2 = command.Substring(pos + 1);
                    t1 = "Foreign Data Store";
                    break;
                case "ImportXMI":
                    t2 = "Import XMI";
                    break;
                case "ImportXML":
                    t2 = "Import XML";
                    break;
                case "ExportXML":
                    t2 = "Export XML";
                    break;
				default:
					t2 = command.Substring(pos+1);
					break;
			}

			if (t1 == null)
			{
				return t2;
			}

			return t2+" "+t1;
		}//translateMenuText()


		/// <summary>
		/// Dispatches on substrings of the menu item's Name, which holds the command. The checks
		/// run in order, so the first matching suffix decides the action.
		/// </summary>
		private void contextMenuItem_Click(object sender, EventArgs e)
		{
			ToolStripItem clickItem = (ToolStripItem)sender;

			if(clickItem is ToolStripMenuItem == false)
			{
				return;
			}
			ItemTreeNode curNode = (ItemTreeNode)m_curSelectedTree.SelectedNode;

			if(clickItem.Name.IndexOf(".New") != -1)
			{
				Item newItm = curNode.Item;
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("new", this, newItm, curNode);
				act.Execute();

			}//if
			else if(clickItem.Name.IndexOf(".Edit") != -1)
			{
				Item newItm = curNode.Item;
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("edit", this, newItm, curNode);
				act.Execute();

			}//if
			else if(clickItem.Name.IndexOf(".Delete") != -1)
			{
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("delete", this, curNode.Item, curNode);
				act.Execute();
			}
			else if(clickItem.Name.IndexOf(".ImportSchema") != -1)
			{
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("importschema", this, curNode.Item, curNode);
				act.Execute();
			}
			else if(clickItem.Name.IndexOf(".ImportXMI") != -1)
			{
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("importxmi", this, curNode.Item, curNode);
				act.Execute();
			}
			else if(clickItem.Name.IndexOf(".ImportXML") != -1)
			{
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("importxml", this, curNode.Item, curNode);
				act.Execute();
			}
            else if (clickItem.Name.IndexOf(".ExportXML") != -1)
            {
                ActionManager act = ActionManager.GetActionManager;
                act.CreateAction("exportxml", this, curNode.Item, curNode);
                act.Execute();
            }

		}

		/// <summary>
		/// Set only by InitSchemaTreeView. It holds the node for the DataStore root item.
		/// </summary>
		ItemTreeNode rootNode = null;
		public ItemTreeNode InternalRootNode
		{
			get
			{
				return rootNode;
			}
			set
			{
				rootNode = value;
			}
		}
		Item rootItem = null;
		private Item InternalRootItem
		{
			get
			{
				return rootItem;
			}
			set
			{
				rootItem = value;
			}
		}


		/// <summary>
		/// Commits the open panel, then runs "new" on the root. The second CheckDialog commits or
		/// parks whatever panel the action opened, and its result is not checked.
		/// </summary>
		private void toolStripButtonNewSchema_Click(object sender, System.EventArgs e)
		{
			if (!this.CheckDialog())
			{
				return;
			}

			ActionManager act = ActionManager.GetActionManager;
			act.CreateAction("new", this, this.InternalRootNode.Item, this.InternalRootNode);
			act.Execute();

			this.CheckDialog();
		}

		private void treeViewSchemas_BeforeSelect(object sender, TreeViewCancelEventArgs e)
		{
			// Blocks the selection change while the open panel fails to commit.
			if (!this.CheckDialog())
			{
				//cancle the event
				e.Cancel = true;
			}
			// A commit that rebuilt the node being selected (a class's property) leaves it out of the tree: the node
			// rebuilt for its item is selected instead.
			else if (e.Node.TreeView == null)
			{
				e.Cancel = true;
				m_curSelectedTree.SelectedNode = getNodeFromKeyPath(((ItemTreeNode)e.Node).Item.GetKeyPath('.'));
			}
		}

		private void toolStripButtonNewClass_Click(object sender, System.EventArgs e)
		{
			// New Class applies only to a schema node. CheckDialog still runs at the end either
			// way.
			ItemTreeNode curNode = (ItemTreeNode)m_curSelectedTree.SelectedNode;

			if(curNode is SchemaNode)
			{
				if (!CheckDialog())
				{
					return;
				}
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("new", this, curNode.Item, curNode);
				act.Execute();

			}//if

			CheckDialog();
		}

		private void toolStripButtonNewProperty_Click(object sender, System.EventArgs e)
		{
			// New Property applies only to a feature class node. CheckDialog still runs at the end
			// either way.
			ItemTreeNode curNode = (ItemTreeNode)m_curSelectedTree.SelectedNode;

			if(curNode is FeatureClassNode)
			{
				if (!CheckDialog())
				{
					return;
				}
               
				ActionManager act = ActionManager.GetActionManager;
				act.CreateAction("new", this, curNode.Item, curNode);
				act.Execute();

			}//if
			CheckDialog();
		}
		
		private void toolStripButtonLoadSchemaFile_Click(object sender, System.EventArgs e)
		{
			// Imports against the root node, whatever node is currently selected.
			ActionManager act = ActionManager.GetActionManager;
			act.CreateAction("importschema", this, this.InternalRootNode.Item, this.InternalRootNode);
			act.Execute();
		}

		private void SchemaEditorForm_Load(object sender, System.EventArgs e)
		{

			if (_providerType == FdoProviderType.Shp || _providerType == FdoProviderType.Sdf || _providerType == FdoProviderType.Sqlite)
			{
				//if single file based provider (that is, there's only one datastore allowed) then disable 
				//NewSchema button, because we can create only one schema, so no need for NewSchema button
                toolStripButtonNewSchema.Visible = false;
				
			}
			else
			{
                toolStripButtonNewSchema.Visible = true;
			}

			// Button state is computed once the form has loaded, for whatever node the factory
			// selected.
			updateToolButtonStatus();
			
		}//SchemaEditorForm_Load()

		private void helpButton_Click(object sender, System.EventArgs e)
		{
            Autodesk.AutoCAD.ApplicationServices.Application.InvokeHelp(null, "schema_editor_dialog_box");
		}

		private void SchemaEditorForm_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			//use helpButton_Click() so they do same function
			helpButton_Click(sender, hlpevent);
		}	






		
		private void ExportSchemasToXml(string fileName)
		{
			FeatureSchemaCollection fsc = null;
			// The save button is enabled only for store and schema nodes. So a non-root selection
			// is taken as a schema, looked up by the node's Name, and exported on its own in a new
			// collection.
			if (this.treeViewSchemas.SelectedNode.Parent == null)
			{
				fsc = this.CurrentSchemaCollection;
			}
			else
			{
				fsc = new FeatureSchemaCollection(null);
				String schemaName = treeViewSchemas.SelectedNode.Name;
				FeatureSchema selSchema = this.CurrentSchemaCollection[schemaName];
				fsc.Add(selSchema);
			}
			if (null != fsc)
			{
				fsc.WriteXml(fileName);
			}
		}

		/// <summary>
		/// Returns a fixed number per static provider type: 30 for Oracle, 64 for MySql, 128 for
		/// SqlServer, and 256 for every other type, including SQLServerSpatial.
		/// </summary>
		public static int QueryLimit()
		{
			switch (ProviderType)
			{
				case FdoProviderType.Oracle:
					return 30;
				case FdoProviderType.MySql:
					return 64;
				case FdoProviderType.SqlServer:
					return 128;
				default:
					return 256;
			}
		}

		/// <summary>
		/// Same sequence as Apply, but on success the form closes with OK. If Apply reports
		/// failure, DialogResult None keeps it open. With no Apply subscriber, the form closes with
		/// OK straight away.
		/// </summary>
		private void okButton_Click(object sender, EventArgs e)
		{
			Notification();
			if ( !_clickYes )
			{
				return;
			}

            if (!CheckDialogForOK())
            {
				return;
			}

			if (Apply != null)
			{				
				Apply.Invoke(this,new EventArgs());                
				
				if (!this.IsApplied)
				{
					this.DialogResult = DialogResult.None;
					return;
				}                               
			}
            
            this.DialogResult = DialogResult.OK;
			this.Close();
            return;
		}
        /// <summary>
        /// Same commit logic as CheckDialog, but it sets DialogResult instead of clearing
        /// IsApplied. The result is OK after a commit and Cancel when nothing had changed.
        /// okButton_Click overrides it later.
        /// </summary>
        public bool CheckDialogForOK()
        {
            ItemTreeNode tempItemTreeNode = (ItemTreeNode)m_curSelectedTree.SelectedNode;
            ItemTreeView tempMCurSelectedTree = m_curSelectedTree;

            bool bOK = true;

            if (this.workspace.Controls.Count > 0)
            {
                BaseControl control = (BaseControl)workspace.Controls[0];

                if (control.IsChanged)
                {
                    if (!control.Commit())
                    {
                        bOK = false;
                    }
                    else
                    {
                        this.RemoveUserControl(control, false);
                        this.DialogResult = DialogResult.OK;
                    }
                }//if
                else
                {
                    this.RemoveUserControl(control, false);
                    this.DialogResult = DialogResult.Cancel;
                }
            }//if

            // Restores the selection captured at the start, as CheckDialog does.
            m_curSelectedTree = tempMCurSelectedTree;
            m_curSelectedTree.SelectedNode = tempItemTreeNode;

            return bOK;
        }
	}
}
