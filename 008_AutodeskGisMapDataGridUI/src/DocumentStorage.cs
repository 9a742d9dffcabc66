using System;
using System.Linq;
using System.Xml.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using OSGeo.FDO.Connections;
using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform;
using FS = Autodesk.Gis.ObjectModels.FeatureSource;

namespace Autodesk.Gis.Map.DataGrid.UI
{
    /// <summary>
    /// What the grid keeps for one drawing: its feature service (the feature sources of the map
    /// server stand-in's library, each opened through the feature data stand-in), the data name last
    /// shown, and its pickfirst selection.
    /// </summary>
    internal class DocumentStorage : IDisposable
    {
        private readonly Document m_doc;
        private readonly SelectionSetManager m_selSetManager;

        public DocumentStorage(Document doc)
        {
            m_doc = doc;
            m_selSetManager = new SelectionSetManager(doc);
        }

        public Document Document { get { return m_doc; } }
        public SelectionSetManager SelSetManager { get { return m_selSetManager; } }
        /// <summary>The data name of the view made last (shown again when the drawing is active again).</summary>
        public QualifiedDataName CurrentDataName { get; private set; }

        public unsafe IGWS* Gws()
        {
            return (IGWS*)NativeCells.Of(this);
        }

        #region Feature sources
        private static MgResourceService Resources()
        {
            return (MgResourceService)new MgSiteConnection().CreateService(MgServiceType.ResourceService);
        }

        /// <summary>The library's feature source of that name (its resource id, or the resource's name); null for none.</summary>
        public MgResourceIdentifier FindFeatureSource(string featureSourceName)
        {
            if (string.IsNullOrEmpty(featureSourceName))
                return null;
            MgResourceService resources = Resources();
            if (featureSourceName.Contains("://"))
            {
                MgResourceIdentifier id = new MgResourceIdentifier(featureSourceName);
                return resources.ResourceExists(id) ? id : null;
            }
            MgByteReader list = resources.EnumerateResources(new MgResourceIdentifier("Library://"), -1, MgResourceType.FeatureSource);
            return XDocument.Parse(list.ToString()).Root.Elements("ResourceDocument").Elements("ResourceId")
                .Select(e => new MgResourceIdentifier(e.Value)).FirstOrDefault(id => id.GetName() == featureSourceName);
        }

        /// <summary>Opens the data store a feature source document names (its provider and parameters).</summary>
        public IConnection Connect(string featureSourceName)
        {
            MgResourceIdentifier id = FindFeatureSource(featureSourceName);
            if (id == null)
                throw new ArgumentException(featureSourceName);
            XElement root = XDocument.Parse(Resources().GetResourceContent(id).ToString()).Root;
            IConnection connection = OSGeo.FDO.ClientServices.FeatureAccessManager.GetConnectionManager().CreateConnection(root.Element("Provider").Value);
            connection.ConnectionString = string.Join(";", root.Elements("Parameter").Select(p => p.Element("Name").Value + "=" + p.Element("Value").Value));
            connection.Open();
            return connection;
        }

        private FS.FeatureSource FeatureSourceDocument(IDataView view)
        {
            MgResourceIdentifier id = view == null ? null : FindFeatureSource(view.DataName.FeatureSource);
            return id == null ? null : new FS.FeatureSource(Resources().GetResourceContent(id).ToString());
        }

        /// <summary>The extensions of the feature source made on the view's class.</summary>
        private FS.Extension[] Extensions(IDataView view)
        {
            FS.FeatureSource doc = FeatureSourceDocument(view);
            if (doc == null)
                return new FS.Extension[0];
            DataTableDataName table = view.DataName as DataTableDataName;
            LayerDataName layer = view.DataName as LayerDataName;
            string cls = view.DataName.Schema + ":" + (table != null ? table.DataTable : layer != null ? layer.FeatureClass : null);
            return doc.Extensions.Cast<FS.Extension>().Where(x => x.FeatureClass == cls).ToArray();
        }
        #endregion

        #region Data views
        /// <summary>
        /// The view of a class or table (no layer named), or of a layer of the current map.
        /// </summary>
        public IDataView CreateDataView(string rsFeatureSourceName, string rsSchemaName, string rsClassTableName, string rsLayerName)
        {
            if (!string.IsNullOrEmpty(rsLayerName))
            {
                AcMapLayer layer = AcMapMap.GetCurrentMap().GetLayers().Cast<AcMapLayer>().FirstOrDefault(l => l.Name == rsLayerName);
                if (layer == null)
                    return null;
                string[] cls = layer.FeatureClassName.Split(':');
                return CreateDataView(new LayerDataName(new MgResourceIdentifier(layer.FeatureSourceId).GetName(), cls[0], cls[cls.Length - 1], rsLayerName));
            }
            return CreateDataView(new DataTableDataName(rsFeatureSourceName, rsSchemaName, rsClassTableName));
        }

        public IDataView CreateSurveyDataView(string rsFeatureSourceName, string rsProjectName, string rsSurveyName, string rsPointGroupName, bool bShowUnclassified)
        {
            return CreateDataView(new SurveyPointsDataName(rsFeatureSourceName, rsProjectName, rsSurveyName, rsPointGroupName, bShowUnclassified));
        }

        /// <summary>The view of a data name (null for a kind the grid does not show), with its rows read.</summary>
        public IDataView CreateDataView(QualifiedDataName name)
        {
            DataView view = null;
            if (name is SurveyPointsDataName)
                view = new DataViewSurveyPoints(this, (SurveyPointsDataName)name);
            else if (name is LayerDataName)
                view = new DataViewLayer(this, (LayerDataName)name);
            else if (name is DataTableDataName)
                view = new DataViewTable(this, (DataTableDataName)name);
            if (view == null)
                return null;
            try
            {
                view.UpdateQuery();
            }
            catch
            {
                view.Dispose();
                throw;
            }
            CurrentDataName = name;
            return view;
        }
        #endregion

        #region Extensions
        public bool HasExtensionWithJoin(IDataView view)
        {
            return Extensions(view).Any(x => x.AttributeRelates.Count > 0);
        }

        public bool HasExtensionWithCalculation(IDataView view)
        {
            return Extensions(view).Any(x => x.CalculatedPropertys.Count > 0);
        }

        public bool IsCalculatedProperty(IDataView view, string name)
        {
            return Extensions(view).Any(x => x.CalculatedPropertys.Cast<FS.CalculatedProperty>().Any(c => c.Name == name));
        }

        /// <summary>An extension is made on a class of a feature source of the library.</summary>
        public bool CanExtensionBeChanged(IDataView view)
        {
            return FeatureSourceDocument(view) != null;
        }

        /// <summary>Starts the data extension plug-in's command on the view's class.</summary>
        private void SendDataExtensionCommand(string command, IDataView view)
        {
            if (view == null)
                return;
            QualifiedDataName name = view.DataName;
            DataTableDataName table = name as DataTableDataName;
            LayerDataName layer = name as LayerDataName;
            m_doc.SendStringToExecute(command + "\n" + name.FeatureSource + "\n" + name.Schema + "\n"
                + (table != null ? table.DataTable : layer != null ? layer.FeatureClass : "") + "\n\n", true, false, false);
        }

        public void PromptCreateExtension(IDataView view) { SendDataExtensionCommand("MapDefineJoin", view); }
        /// <summary>The extended properties dialog (007's ManageExtendedProperties) is out of the build.</summary>
        public void PromptManageExtension(IDataView view) { }
        public void PromptCreateCalculation(IDataView view) { SendDataExtensionCommand("MapDefineCalculation", view); }

        /// <summary>The calculation editor is the add-on's native data extension module's (not here).</summary>
        public void PromptEditCalculation(IDataView view, string name) { }

        /// <summary>Removes the calculated property from the class's extensions and writes the feature source back.</summary>
        public void PromptDeleteCalculation(IDataView view, string name)
        {
            FS.FeatureSource doc = FeatureSourceDocument(view);
            if (doc == null)
                return;
            foreach (FS.Extension x in doc.Extensions)
                for (int i = x.CalculatedPropertys.Count - 1; i >= 0; i--)
                    if (x.CalculatedPropertys[i].Name == name)
                        x.CalculatedPropertys.RemoveAt(i);
            Resources().SetResource(FindFeatureSource(view.DataName.FeatureSource), new MgByteReader(doc.ToXml(), MgMimeType.Xml), null);
        }

        /// <summary>The split and merge rules dialog is the add-on's native module's (not here).</summary>
        public void PromptSplitMerge(IDataView view) { }
        #endregion

        public void Dispose()
        {
            m_selSetManager.Dispose();
        }
    }

    /// <summary>The drawing's pickfirst selection as the grid follows it.</summary>
    internal class SelectionSetManager : IDisposable
    {
        private readonly Document m_doc;

        public SelectionSetManager(Document doc)
        {
            m_doc = doc;
            m_doc.ImpliedSelectionChanged += OnImpliedSelectionChanged;
        }

        public event EventHandler PickfirstChanged;

        private void OnImpliedSelectionChanged(object sender, EventArgs e)
        {
            PickfirstChanged?.Invoke(this, e);
        }

        public void ClearPickfirst()
        {
            m_doc.Editor.SetImpliedSelection(new Autodesk.AutoCAD.DatabaseServices.ObjectId[0]);
        }

        public void SelectClear()
        {
            ClearPickfirst();
        }

        public void Dispose()
        {
            m_doc.ImpliedSelectionChanged -= OnImpliedSelectionChanged;
        }
    }
}
