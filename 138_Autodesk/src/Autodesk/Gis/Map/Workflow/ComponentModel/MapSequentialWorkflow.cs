/*
 * Exposes a sequential workflow root activity whose read-only output properties report the live
 * state of the AutoCAD Map session. That state covers the layers, top layer, groups and name of
 * the current map, the maps and layouts of the active drawing, and the feature sources and feature
 * classes in the resource library. Apart from LayerCount and RootGroup, the output getters query
 * the session on every read. They store the result in the property's registered DependencyProperty
 * through SetValue and return it through GetValue, so the dependency property holds the latest
 * snapshot that bindings can read. Most getters first check IsZeroDocking and yield an empty, null
 * or zero result when no document is open. FeatureClasses builds on Connections, and TopLayer
 * builds on Layers, so reading them also refreshes those snapshots.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using System.Workflow.ComponentModel;
using System.Workflow.Activities;
using System.ComponentModel;
using System.ComponentModel.Design;
using Autodesk.Gis.Map.Workflow.Services;
using Autodesk.Gis.Map.Workflow.Resource;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Utils;
using System.Drawing.Design;
using OSGeo.MapGuide;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using System.Xml;

using System.Workflow.Runtime;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    //derived from sequentialworkflow so that it can be used to draw bindings and connections
    //here add new properties with respect to map
    [Designer(typeof(MapSequentialWorkflowDesigner), typeof(IRootDesigner))]
    [Designer(typeof(MapSequentialWorkflowDesigner), typeof(IDesigner))]
    [MapWorkflowDescription("SequentialWorkflowForMapActivities")]
    public sealed class MapSequentialWorkflow : SequentialWorkflowActivity
    {
        /// <summary>
        /// Plain backing field, not a dependency property; the constructor fills it with a
        /// localized name, so it starts non-null.
        /// </summary>
        string displayName = null;
        [Browsable(true)]
        [LocalizedDisplayName("DisplayName")]
        [MapCategory("Activity")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string DisplayName
        {
            get
            {
                return displayName;
            }
            set
            {
                displayName = value;
            }
        }

        /// <summary>
        /// Redeclares the inherited Enabled only to attach property-grid category and serialization
        /// attributes; reads and writes pass straight through to base.Enabled, so no separate state
        /// is kept here.
        /// </summary>
        [Browsable(true)]
        [LocalizedDisplayName("Enabled")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapCategory("Activity")]
        public bool Enabled
        {
            get
            {
                return base.Enabled;
            }
            set
            {
                base.Enabled = value;
            }
        }

        [Browsable(false)]
        [ReadOnly(true)]
        [MapWorkflowDescription("NumberOfLayersInMap")]
        [MapCategory("OutputParameters")]
        public int LayerCount
        {
            // Unlike the list properties, this count is computed on each read and never stored in
            // a dependency property.
            get
            {
                // With no document open there is no current map to ask, so zero is returned
                // instead of calling AcMapMap.GetCurrentMap.
                if (IsZeroDocking())
                {
                    return 0;
                }
                else
                {
                    return AcMapMap.GetCurrentMap().GetLayers().Count;
                }
            }
        }

        public static DependencyProperty TopLayerProperty = DependencyProperty.Register("TopLayer", typeof(string), typeof(MapSequentialWorkflow));
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [ReadOnly(true)]
        [BindingRules(typeof(string), "Layer")]
        [MapWorkflowDescription("NameOfTheToplayer")]
        [MapWorkflowDisplayName("TopLayer")]
        [MapCategory("OutputParameters")]
        public string TopLayer
        {
            get
            {
                // Stays null when no document is open or the map has no layers.
                string k = null;
                if (!IsZeroDocking())
                {
                    // Reading Layers rebuilds the whole layer list and overwrites LayersProperty
                    // as a side effect; only index 0 is used, e.g. layers Roads then Parcels give
                    // "Roads".
                    if (Layers.Count > 0)
                    {
                        k = Layers[0];
                    }
                }
                // Store-then-read: the value returned equals k, but writing it first keeps the
                // bound dependency property in step with the live map.
                SetValue(TopLayerProperty, k);
                return (string)GetValue(TopLayerProperty);
            }
        }

        /// <summary>
        /// Fixed marker used as the root group's name in bindings; it is not read from the map, and
        /// IsRootGroup recognizes it by comparing against this exact text.
        /// </summary>
        private static string RootGroupId = "{<Root Group>(Current Map)}";
        public static DependencyProperty RootGroupProperty = DependencyProperty.Register("RootGroup", typeof(string), typeof(MapSequentialWorkflow));
        [ReadOnly(true)]
        [Browsable(false)]
        [MapWorkflowDescription("TheRootGroup")]
        [MapWorkflowDisplayName("RootGroup")]
        [BindingRules(typeof(string), "Root Group")]
        [MapCategory("OutputParameters")]
        public string RootGroup
        {
            get
            {
                // The marker never changes, so this write only makes sure the dependency property
                // is populated before a binding reads it.
                SetValue(RootGroupProperty, RootGroupId);
                return (string)GetValue(RootGroupProperty);
            }
        }
        /// <summary>
        /// String == is an ordinal, case-sensitive comparison, so only the exact marker text
        /// matches; null or any differently cased text returns false.
        /// </summary>
        public static bool IsRootGroup(string group)
        {
            return RootGroupId == group;
        }

        public static DependencyProperty LayersProperty = DependencyProperty.Register("Layers", typeof(List<string>), typeof(MapSequentialWorkflow));
        [ReadOnly(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDescription("ListOfLayersInMap")]
        [MapWorkflowDisplayName("Layers")]
        [BindingRules(typeof(List<string>), "Layer")]
        [MapCategory("OutputParameters")]
        [Browsable(false)]
        public List<string> Layers
        {
            get
            {
                // A new list is built on each read, so a list returned earlier is not updated by
                // later reads.
                List<string> layernames = new List<string>();
                if (!IsZeroDocking())
                {
                    // Names keep the order GetLayers returns, which TopLayer depends on for its
                    // first entry.
                    foreach (MgLayerBase layer in AcMapMap.GetCurrentMap().GetLayers())
                    {
                        layernames.Add(layer.Name);
                    }
                }
                SetValue(LayersProperty, layernames);
                return (List<string>)GetValue(LayersProperty);
            }
        }

        public static DependencyProperty MapsProperty = DependencyProperty.Register("Maps", typeof(List<string>), typeof(MapSequentialWorkflow));
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [ReadOnly(true)]
        [MapWorkflowDescription("ListOfMaps")]
        [MapWorkflowDisplayName("Maps")]
        [BindingRules(typeof(List<string>), "Map")]
        [MapCategory("OutputParameters")]
        [Browsable(false)]
        public List<string> Maps
        {
            get
            {
                // This getter tests the active document instead of IsZeroDocking, because it reads
                // the drawing database rather than the current map.
                List<string> mapnames = new List<string>();
                Document doc = Application.DocumentManager.MdiActiveDocument;
                if (null == doc)
                {
                    // Returning here skips SetValue, so MapsProperty keeps whatever snapshot an
                    // earlier read stored.
                    return mapnames;
                }
                Database db = doc.Database;
                // The management service is obtained per database, so the names listed are all
                // maps of the active drawing, not just the current one.
                AcMapMapManagementService management = AcMapMapManagementService.GetInstance(db);
                AcMapMapCollection maps = management.GetMaps();

                foreach (MgMapBase map in maps)
                {
                    mapnames.Add(map.Name);
                }

                SetValue(MapsProperty, mapnames);
                return (List<string>)GetValue(MapsProperty);
            }
        }

        public static DependencyProperty GroupsProperty = DependencyProperty.Register("Groups", typeof(List<string>), typeof(MapSequentialWorkflow));
        [ReadOnly(true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDescription("ListOfGroupsInMap")]
        [MapWorkflowDisplayName("Groups")]
        [BindingRules(typeof(List<string>), "Group")]
        [MapCategory("OutputParameters")]
        public List<string> Groups
        {
            get
            {
                List<string> names = new List<string>();
                if (!IsZeroDocking())
                {
                    foreach (MgLayerGroup group in AcMapMap.GetCurrentMap().GetLayerGroups())
                    {
                        names.Add(group.Name);
                    }
                }
                SetValue(GroupsProperty, names);
                return (List<string>)GetValue(GroupsProperty);
            }
        }

        public static DependencyProperty LayoutsProperty = DependencyProperty.Register("Layouts", typeof(List<string>), typeof(MapSequentialWorkflow));
        [ReadOnly(true)]
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDescription("LayoutsInDwg")]
        [MapWorkflowDisplayName("Layouts")]
        [BindingRules(typeof(List<string>), "Layout")]
        [MapCategory("OutputParameters")]
        public List<string> Layouts
        {
            get
            {
                List<string> names = new List<string>();
                // As with Maps, a missing active document returns an empty list early and leaves
                // LayoutsProperty unchanged.
                Document doc = Application.DocumentManager.MdiActiveDocument;
                if (null == doc)
                {
                    return names;
                }
                Database db = doc.Database;
                // The lock and the read-only transaction are both disposed by the using blocks;
                // the transaction is never committed, so disposing it aborts it, which is harmless
                // because nothing is modified.
                using (DocumentLock dclock = doc.LockDocument())
                {
                    using (Transaction trans = db.TransactionManager.StartTransaction())
                    {
                        DBDictionary layoutDic = trans.GetObject(db.LayoutDictionaryId,
                            OpenMode.ForRead) as DBDictionary;
                        foreach (DBDictionaryEntry item in layoutDic)
                        {
                            // Each dictionary entry's value is the ObjectId of a Layout object,
                            // which is then opened for read to get its layout name.
                            DictionaryEntry entry = (DictionaryEntry)item;
                            Layout layout = trans.GetObject(
                                (ObjectId)entry.Value, OpenMode.ForRead) as Layout;
                            names.Add(layout.LayoutName);
                        }
                    }
                }
                SetValue(LayoutsProperty, names);
                return (List<string>)GetValue(LayoutsProperty);
            }
        }

        public static DependencyProperty ConnectionsProperty = DependencyProperty.Register("Connections", typeof(List<string>), typeof(MapSequentialWorkflow));
        [ReadOnly(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDescription("CurrentConnections")]
        [MapWorkflowDisplayName("ExistingConnnections")]
        [BindingRules(typeof(List<string>), "Connection ID")]
        [MapCategory("OutputParameters")]
        [Browsable(false)]
        public List<string> Connections
        {
            get
            {
                List<string> names = new List<string>();
                // With no document open the library is not queried and the stored snapshot becomes
                // an empty list.
                if (!IsZeroDocking())
                {
                    // Lists every FeatureSource resource under the library root; depth -1 asks the
                    // MapGuide resource service for all levels below that root.
                    MgByteReader byteReader = Util.ResourceService.EnumerateResources(
                        new MgResourceIdentifier("Library://"), -1, "FeatureSource");
                    // The reader's text is the XML resource listing, which is parsed to pull out
                    // each ResourceId.
                    string xml = byteReader.ToString();
                    XmlDocument xmldoc = new XmlDocument();
                    xmldoc.LoadXml(xml);
                    foreach (XmlNode node in xmldoc.GetElementsByTagName("ResourceId"))
                    {
                        string name = node.InnerText;
                        // Empty ResourceId elements are skipped, so each name kept can be turned
                        // into an MgResourceIdentifier later.
                        if (!string.IsNullOrEmpty(name))
                        {
                            names.Add(name);
                        }
                    }
                }
                SetValue(ConnectionsProperty, names);
                return (List<string>)GetValue(ConnectionsProperty);
            }
        }

        public static DependencyProperty FeatureClassesProperty = DependencyProperty.Register("FeatureClasses", typeof(List<string>), typeof(MapSequentialWorkflow));
        [ReadOnly(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [MapWorkflowDescription("CurrentFeatureClasses")]
        [MapWorkflowDisplayName("ExistingFeatureClasses")]
        [BindingRules(typeof(List<string>), "Feature Class")]
        [MapCategory("OutputParameters")]
        [Browsable(false)]
        public List<string> FeatureClasses
        {
            get
            {
                List<string> names = new List<string>();
                // Reading Connections queries the resource service again and refreshes
                // ConnectionsProperty as a side effect.
                List<string> connectionlist = Connections;
                List<string> rasterfcnames = new List<string>();
                foreach (string connName in connectionlist)
                {
                    // The try covers a single connection: any exception skips the rest of that
                    // connection, but names it already added stay in the list.
                    try
                    {
                        MgResourceIdentifier resId = new MgResourceIdentifier(connName);
                        MgStringCollection schemacollection
                            = Util.FeatureService.GetSchemas(resId);
                        int schemacount = schemacollection.GetCount();
                        //Raster Layers
                        bool hasrasterinconfig = false;
                        // When the raster configuration yields a non-null list, its entries are
                        // paired by index with the classes of each schema instead of reading
                        // feature ids.
                        if (Util.IsRasterLayer(resId))
                        {
                            rasterfcnames = Util.GetRasterFeatureClassesFromConfig(resId);
                            // rasterfcnames is reassigned only for raster connections; for vector
                            // ones hasrasterinconfig stays false, so an earlier connection's list
                            // is never used.
                            if (null != rasterfcnames)
                            {
                                hasrasterinconfig = true;
                            }
                        }
                        for (int i = 0; i < schemacount; i++)
                        {
                            string schemaName = schemacollection.GetItem(i);
                            MgStringCollection classcollection
                                = Util.FeatureService.GetClasses(resId,
                                schemacollection.GetItem(i));
                            int classcount = classcollection.GetCount();
                            for (int j = 0; j < classcount; j++)
                            {
                                if (Util.IsRasterLayer(resId))
                                {
                                    if (hasrasterinconfig)
                                    {
                                        // Classes beyond the configured list are dropped: with
                                        // three classes and two configured names, only classes 0
                                        // and 1 produce "schema:class:name@connection" entries.
                                        if (j < rasterfcnames.Count)
                                        {
                                            string existValue = string.Format("{0}:{1}:{2}@{3}",
                                                schemaName, classcollection.GetItem(j), rasterfcnames[j], connName);
                                            names.Add(existValue);
                                        }
                                    }
                                    else
                                    {
                                        /*for raster layer, its feature class must be in form of
                                         * schema:class:fid
                                         */
                                        MgFeatureReader fr = Util.FeatureService.SelectFeatures(resId,
                                            classcollection.GetItem(j), new MgFeatureQueryOptions());
                                        // Without configuration every feature of the class is read
                                        // and each FeatId adds one entry, so a class with five
                                        // features yields five names.
                                        try
                                        {
                                            while (fr.ReadNext())
                                            {
                                                string fid = fr.GetString("FeatId");
                                                string existValue = string.Format("{0}:{1}:{2}@{3}",
                                                    schemaName, classcollection.GetItem(j), fid, connName);

                                                names.Add(existValue);
                                            }
                                        }
                                        finally
                                        {
                                            // The reader is closed even when GetString throws;
                                            // that exception then reaches the per-connection catch
                                            // and ends this connection.
                                            fr.Close();
                                        }
                                    }
                                }
                                else
                                {
                                    /*for vector layer, its fc must be in form of schema:class
                                     */
                                    string existValue = string.Format("{0}:{1}@{2}",
                                        schemaName, classcollection.GetItem(j), connName);
                                    names.Add(existValue);
                                }
                            }
                        }
                    }
                    catch (System.Exception)
                    {
                        continue;
                    }
                }
                SetValue(FeatureClassesProperty, names);
                return (List<string>)GetValue(FeatureClassesProperty);
            }
        }

        public static DependencyProperty ParametersProperty = DependencyProperty.Register("Parameters", typeof(Dictionary<string, object>), typeof(MapSequentialWorkflow));
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Dictionary<string, object> Parameters
        {
            // A plain dependency property with no computed value; it is hidden from the property
            // grid and serializer, and reads null until something sets it.
            get
            {
                return (Dictionary<string, object>)GetValue(ParametersProperty);
            }
            set
            {
                SetValue(ParametersProperty, value);
            }
        }
        public static DependencyProperty CurrentMapProperty = DependencyProperty.Register("CurrentMap", typeof(string), typeof(MapSequentialWorkflow));
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [ReadOnly(true)]
        [Browsable(false)]
        [MapWorkflowDescription("CurrentMap")]
        [MapWorkflowDisplayName("CurrentMap")]
        [BindingRules(typeof(string), "Map")]
        [MapCategory("OutputParameters")]
        public string CurrentMap
        {
            get
            {
                // Stays null when no document is open, and that null is what gets stored.
                string mapname = null;
                if (!IsZeroDocking())
                {
                    mapname = AcMapMap.GetCurrentMap().Name;
                }
                SetValue(CurrentMapProperty, mapname);
                return (string)GetValue(CurrentMapProperty);
            }
        }

        public MapSequentialWorkflow()
        {
            // Sets the activity Name before the localized display name is assigned.
            InitializeComponent();
            DisplayName = LocalizedStrings.GetString("MapSequentialWorkflow");
        }

        [System.Diagnostics.DebuggerNonUserCode]
        private void InitializeComponent()
        {
           this.Name = "MapSequentialWorkflow";
        }

        /// <summary>
        /// True when the document collection is empty; the map-based getters use it to avoid asking
        /// AcMapMap for a current map when no drawing exists.
        /// </summary>
        private bool IsZeroDocking()
        {
            return Application.DocumentManager.Count == 0;
        }
    }
}
