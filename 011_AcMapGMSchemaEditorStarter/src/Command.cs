/*
 * Three AutoCAD commands create a new FDO data store (SHP, SDF or SQLite) beside the current
 * drawing and attach it to the active Map project. The shared worker builds the store through an
 * AECSession and registers it in the project's data table and connection list. It then opens a raw
 * FDO connection and applies a one-class feature schema with an association, followed by a default
 * spatial context. The spatial context and the later project loading run only when the schema
 * apply has succeeded, and the connection is disconnected on every path once it has been made.
 * Finally it activates the connection and loads the project either into the current drawing or
 * through the freestanding drawing manager.
 */
using System;
using System.Runtime.InteropServices;
using Autodesk.AutoCAD.Runtime;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.GraphicsInterface;

using System.Windows;
using Autodesk.Gis.Map.ObjectData;
using Autodesk.Gis.Map.Connection;
using Autodesk.Gis.Map.Utilities;
using Autodesk.Gis.Map.Constants;
using Autodesk.Gis.Map;
using Autodesk.Gis.Map.Project;
using Autodesk.Gis.Map.Workspace;

using Autodesk.Gis.Map.ObjectDataEx;
using Autodesk.Gis.Map.FDOConnection;
using OSGeo.FDO.Schema;

using Autodesk.Gis.UI.CoordinateSystem;
using OSGeo.FDO.Commands.SpatialContext;
using OSGeo.FDO.Common;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Geometry;
using fdoDataPropertyType = OSGeo.FDO.Schema.DataPropertyDefinitionType;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Commands.Schema;
using Autodesk.Gis.Map.ToolUtils;
using Table = Autodesk.Gis.Map.ObjectData.Table;



namespace AcMapGMSchemaEditorStarter
{
    /// <summary>
    /// Selects the FDO provider, the file extension and the naming scheme that the shared worker
    /// uses for the new data store.
    /// </summary>
    internal enum CreateFileType
    {
        SHP = 0,
        SDF = 1,
        SQLite = 2
    }

    /// <summary>
    /// Holds the registered command entry points, each of which only forwards a fixed file type to
    /// the shared worker.
    /// </summary>
    public class MyCommands
    {
        [CommandMethod("CreateGMDefinitionSHP")]
        public static void CreateGMDefinitionSHP()
        {
            CreateGMDefintion(CreateFileType.SHP);
        }

        [CommandMethod("CreateGMDefinitionSDF")]
        public static void CreateGMDefinitionSDF()
        {
            CreateGMDefintion(CreateFileType.SDF);
        }

        [CommandMethod("CreateGMDefinitionSQLite")]
        public static void CreateGMDefinitionSQLite()
        {
            CreateGMDefintion(CreateFileType.SQLite);
        }

        /// <summary>
        /// Runs the whole sequence in order: create the store, register the connection, build the
        /// class definition, open the connection, apply the schema and then the spatial context,
        /// disconnect, and load the project. It stops early, after writing a message, if the
        /// project connection cannot be added or if the schema step fails.
        /// </summary>
        internal static void CreateGMDefintion(CreateFileType fileType)
        {
            Document acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database acCurDb = acDoc.Database;
            AECSession mgSession = new AECSession(acCurDb);


            Editor acDocEd = acDoc.Editor;

            CoordinateSystemCodeNameClass autodeskClass;
            string strFDOCoordSysWkt;
            // The WKT string returned here is used again later for the spatial context, so both
            // the store and its context get the same coordinate system.
            Autodesk.Gis.UI.CoordinateSystem.CoordinateSystemManager2009.GetCoordinateSystems(out autodeskClass,
                                                                                              out strFDOCoordSysWkt);

            // The store path is the drawing path with its last extension swapped, e.g.
            // "C:\maps\site.dwg" becomes "C:\maps\site.sqlite" for SQLite. If the path has no '.',
            // p is -1 and Remove throws ArgumentOutOfRangeException.
            int p = acCurDb.Filename.LastIndexOf('.');
            string extension = ".sdf";
            if (fileType == CreateFileType.SQLite)
                extension = ".sqlite";
            else if (fileType == CreateFileType.SHP)
                extension = ".shp";
            String strURL = acCurDb.Filename.Remove(p) + extension;


            // create parameters to be used to create data store
            FdoDataStorePropertyDictionary mgPropDic = new FdoDataStorePropertyDictionary();

            // property specific to SDF provider
            mgPropDic.SetProperty("DefaultFileLocation", strURL);
            
            string bQualifiedNames;
            string schemaName;
            string datastoreName;
            // SDF and SQLite stores use the fixed schema name "Drawings" and are named after the
            // document. For SQLite the dots are replaced, so "site.dwg" becomes "site_dwg". Shape
            // files instead use the drawing's original file name as the schema name, the fixed
            // store name "ShapeFiles", and an extra DefRasterLocation property.
            if (fileType != CreateFileType.SHP)
            {
                schemaName = "Drawings";
                bQualifiedNames = "False";
                datastoreName = acDoc.Name;
                if (fileType == CreateFileType.SQLite)
                    datastoreName = datastoreName.Replace('.', '_');
            }
            else
            {
                bQualifiedNames = "True";
                schemaName = acCurDb.OriginalFileName;
                datastoreName = "ShapeFiles";
                mgPropDic.SetProperty("DefRasterLocation", acDoc.Name);
            }
            

            // The provider follows the same three-way choice as the extension: SHP, then SQLite,
            // otherwise Sdf.
            acDocEd.WriteMessage("Create Data Store.\n");
            // create data store
            DataConnection mgDataConn = 
                mgSession.CreateDataStore((fileType == CreateFileType.SHP) ? Providers.SHP: 
                                          ((fileType == CreateFileType.SQLite) ? Providers.SQLite: Providers.Sdf),
                                          datastoreName, mgPropDic);

            // set attributes
            DataLink mgDataLink = new DataLink(mgDataConn.Name);
            // Adds an empty record keyed by the new connection's name to the project's FDO data
            // table before the connection itself is added to the project.
            Table table = mgSession.MapApplication.ActiveProject.FDOMgr.DataTable;
            table.AddBlankRecord(mgDataLink);

            // create current Map project
            MgProject mapProject = mgSession.MapApplication.ActiveProject;
            // A null result ends the command here. The data store and the blank record created
            // above are left as they are.
            FdoConnection currConn = mapProject.Connections.AddConnection(mgDataConn);
            if (currConn == null)
            {
                acDocEd.WriteMessage("Create Connection Failed.\n");
                return;
            }
                
            // create GM FDO Connection
            FDOConnection fdoConn = new FDOConnection();
            // Binds the connection object to the project task and the named connection. It is not
            // opened until the schema definition below is complete.
            fdoConn.Connect(mapProject.TaskId, currConn.Name);

            // set coordinate system
            FdoApplyCoordinateSystemCommand fdoCordCmd = 
                   (FdoApplyCoordinateSystemCommand)  fdoConn.FdoConnection.CreateCommand(CommandType.CommandType_ApplyCoordinateSystem);
            fdoCordCmd.SetName(schemaName);
            fdoCordCmd.SetCoordinateSystemWkt(strFDOCoordSysWkt);
            fdoCordCmd.SetIfExist(1); //  Overwrite if exists

            // This variable is reused for each ordinary string property below: it is reassigned,
            // configured and added to the class one after another.
            FdoDataPropertyDefinition dataProp;

            // change the old X, Y column names to "Location"
            FdoGeometricPropertyDefinition mgGeomProp = new FdoGeometricPropertyDefinition(Utility.FDOLocation, String.Empty);

            // add geometry type property
            FdoDataPropertyDefinition mgGeomTypeProp = new FdoDataPropertyDefinition(Utility.FDOGeometricType, String.Empty);
            mgGeomTypeProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            mgGeomTypeProp.IsReadOnly = false;
            mgGeomTypeProp.Nullable = true; 
            mgGeomTypeProp.Length = MapConstants.MaxFDOStrLen;


            // add linear reference property
            FdoDataPropertyDefinition mgLinerefProp = new FdoDataPropertyDefinition(Utility.FDOLinearReference, String.Empty);
            mgLinerefProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            mgLinerefProp.IsReadOnly = false;
            mgLinerefProp.Nullable = true; 


            // add (spatial) context property
            FdoDataPropertyDefinition mgContextProp = new FdoDataPropertyDefinition("Context", String.Empty);
            mgContextProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            mgContextProp.IsReadOnly = false;
            mgContextProp.Nullable = false;
            mgContextProp.Length = MapConstants.MaxDictStr;

            // The class receives its properties in this order: geometry, then linear reference
            // (only when present), then context, then the string attributes.
            FdoClassDefinition mgClassDef = new FdoClassDefinition(GMConstants.FdoClassDefault, String.Empty);
            // Add the properties, including geometry props, to the class definition
            mgClassDef.Properties.Add(mgGeomProp);

            AcMapDMElement[] comps = mgSession.MapApplication.ActiveProject.DataManager.SymbolComponents;
            // The linear-reference property is added only when the project has at least one symbol
            // component. Otherwise it is built but left out of the class.
            if (comps.Length > 0 )
            {
                mgClassDef.Properties.Add(mgLinerefProp);
            }
            mgClassDef.Properties.Add(mgContextProp);

            // add feature ID
            dataProp = new FdoDataPropertyDefinition(GMConstants.FdoPropIDName, String.Empty);
            dataProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            dataProp.IsReadOnly = false;
            dataProp.Nullable = false;
            dataProp.Length = MapConstants.MaxFeatureIDStrLen;
            mgClassDef.Properties.Add(dataProp);

            // add Feature Class
            dataProp = new FdoDataPropertyDefinition(GMConstants.FdoPropShortClassDef, String.Empty);
            dataProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            dataProp.IsReadOnly = false;
            dataProp.Nullable = true;
            dataProp.Length = MapConstants.MaxFeatureClassStrLen;
            mgClassDef.Properties.Add(dataProp);
            
            // add Theme 
            dataProp = new FdoDataPropertyDefinition(GMConstants.FdoPropTheme, String.Empty);
            dataProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            dataProp.IsReadOnly = false;
            dataProp.Nullable = true;
            dataProp.Length = MapConstants.MaxFeatureThemeStrLen;
            mgClassDef.Properties.Add(dataProp);
            
            // add Feature Class Description
            dataProp = new FdoDataPropertyDefinition(GMConstants.FdoPropClassDef, String.Empty);
            dataProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            dataProp.IsReadOnly = false;
            dataProp.Nullable = true;
            dataProp.Length = MapConstants.MaxDictStr;
            mgClassDef.Properties.Add(dataProp);
            
            // add MGConnection
            dataProp = new FdoDataPropertyDefinition(GMConstants.FdoPropConnectionName, String.Empty);
            dataProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            dataProp.IsReadOnly = false;
            dataProp.Nullable = false;
            dataProp.Length = MapConstants.MaxConnectionName;
            mgClassDef.Properties.Add(dataProp);

            // add Feature Class information
            dataProp = new FdoDataPropertyDefinition(GMConstants.FdoPropDictionary, String.Empty);
            dataProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            dataProp.IsReadOnly = false;
            dataProp.Nullable = true;
            dataProp.Length = MapConstants.MaxFeatureStrLen;
            mgClassDef.Properties.Add(dataProp);

            // add feature class
            dataProp = new FdoDataPropertyDefinition(GMConstants.FdoPropFeatureClass, String.Empty);
            dataProp.DataType = fdoDataPropertyType.DataPropertyType_String;
            dataProp.IsReadOnly = false;
            dataProp.Nullable = true;
            dataProp.Length = MapConstants.MaxFeatureClassStrLen;
            mgClassDef.Properties.Add(dataProp);

            // set identity properties
            DataPropertyDefinitionCollection idProp = mgClassDef.IdentityProperties;
            // The identity property is looked up by name in the class's own collection, so it must
            // already have been added above.
            idProp.Add(mgClassDef.Properties[GMConstants.FdoPropIDName] as DataPropertyDefinition);
            clsFDOAuxiliaryProperties[] auxProps =
               mgSession.MapApplication.ActiveProject.DataManager.AuxProps;
            // Each auxiliary entry adds two empty auxiliary properties suffixed with its index.
            // Two entries, for example, give FdoAuxPropTheme+"0", FdoAuxPropGTheme+"0",
            // FdoAuxPropTheme+"1" and FdoAuxPropGTheme+"1". A null array adds none.
            if (auxProps != null)
            {
                for (int i = 0; i < auxProps.Length; i++)
                {
                    mgClassDef.AddAuxProperty(GMConstants.FdoAuxPropTheme + i.ToString(),
                                              "");
                    mgClassDef.AddAuxProperty(GMConstants.FdoAuxPropGTheme + i.ToString(),
                                              "");
                }
            }

            // The single class is wrapped in a collection because the schema command takes classes
            // through AddRange.
            FdoClassCollection mgClassCol = new FdoClassCollection();
            mgClassCol.Add(mgClassDef);
            


            acDocEd.WriteMessage("Connect to Data Store.\n");
            // Connect a newly created data store
            try
            {
                // An open failure is only written to the command line. The schema step still
                // runs afterwards on this connection.
                fdoConn.Open();
            }
            catch (System.Exception fdoExc)
            {
                acDocEd.WriteMessage(fdoExc.Message);
            }

            // Builds an association named FdoClassDocument, with the same reverse name, linking
            // FdoAuxPropTable to FdoPropObjectDataTable. It does not lock cascades, its delete
            // rule is None, and it is neither composite nor referential.
            FdoAssociationPropertyDefinition leftProperty = new FdoAssociationPropertyDefinition(GMConstants.FdoAuxPropTable,String.Empty);
            FdoAssociationPropertyDefinition rightProperty = new FdoAssociationPropertyDefinition(GMConstants.FdoPropObjectDataTable, String.Empty);
            AssociationDefinition association = new AssociationDefinition(GMConstants.FdoClassDocument, string.Empty);
            association.ReverseName = GMConstants.FdoClassDocument;
            association.LockCascade = false;
            association.DeleteRule = DeleteRule.DeleteRule_None;
            association.IsComposite = false;
            association.IsReferential = false;
            association.Properties.Add(leftProperty);
            association.ReverseProperties.Add(rightProperty);

            // This flag decides both whether the spatial context is applied and whether the
            // command goes on to load the project after disconnecting.
            bool schemaApplied = false;
            try
            {
            // Apply Configuration.
            try
            {
                acDocEd.WriteMessage("Apply Schema.\n");

                FdoApplySchemaCommand fdoApply =
                (FdoApplySchemaCommand)fdoConn.FdoConnection.CreateCommand(CommandType.CommandType_ApplySchema);
                // The schema is applied under the fixed name "Default", not under schemaName
                // chosen above.
                fdoApply.FeatureSchema.Name = "Default";
                fdoApply.FeatureSchema.Description = "My First Test Schema";
                fdoApply.FeatureSchema.Classes.AddRange(mgClassCol);

                fdoApply.FeatureSchema.Associations.Add(association);
        
                // The flag is set only after Execute returns, so any exception from building or
                // running the command leaves it false.
                fdoApply.Execute();
                schemaApplied = true;
            }
            catch (FdoException fdoe) 
            {
                // The FDO-specific catch precedes the general one. Both only report the message
                // and let execution continue into finally.
                acDocEd.WriteMessage(fdoe.Message);
            }
            catch (System.Exception e)
            {
                acDocEd.WriteMessage(e.Message);
            }
            finally
            {
                // This runs in finally, and the spatial context is applied only when the schema
                // apply above succeeded.
                if (schemaApplied)
                {
                SpatialContextInfo fdoSpatial = new SpatialContextInfo();
                // The spatial context takes the data store's name, so an SQLite context gets the
                // underscored form such as "site_dwg".
                fdoSpatial.Name = datastoreName;
                fdoSpatial.Description = "Default MapDT Spatial Context";
                fdoSpatial.SetCoordinateSystemWkt(strFDOCoordSysWkt);

                // The extent type is cast from the project's FDO manager setting. Only a static
                // extent copies the project extent; any other type leaves Extent null.
                fdoSpatial.ExtentType = (clsFDOSpatialContextExtentType) 
                                          mgSession.MapApplication.ActiveProject.FDOMgr.ExtentType;
                fdoSpatial.XYTolerance = 0.00000001;
                fdoSpatial.ZTolerance = 0.00001;
                if (fdoSpatial.ExtentType == clsFDOSpatialContextExtentType.Static)
                    fdoSpatial.Extent = mgSession.MapApplication.ActiveProject.FDOMgr.Extent;
                else
                    fdoSpatial.Extent = null;

                FdoApplySpatialContextCommand fdoApply =
                (FdoApplySpatialContextCommand)fdoConn.FdoConnection.CreateCommand(CommandType.CommandType_ApplySpatialContext);
                // Marks this context as the default, so features without an explicit context refer
                // to it.
                fdoApply.IsDefaultSpatialContext = true;
                acDocEd.WriteMessage("Apply Spatial Context.\n");
                fdoApply.ApplySpatialContext(fdoSpatial);
                }
            }
            }
            finally
            {
            
            // The outer finally disconnects even if applying the spatial context throws, so the
            // connection is released on every path after it was created.
            acDocEd.WriteMessage("Disconnect from Data Store.\n");
            // Disconnect from data store
            fdoConn.Disconnect();
            }
            // A failed schema apply ends the command here, after the disconnect, so the project is
            // neither activated nor loaded.
            if (!schemaApplied)
                return;

            acDocEd.WriteMessage("Open Data Store.\n");
            // Activates the connection and the project only when the project reports that it
            // references FDO. In both cases the new connection then becomes the active one.
            if (mapProject.ReferencingFDO == true)
            {
                currConn.Activate();
                mapProject.Activate();
            }

            mapProject.ActiveConnection = currConn.Name;

            // When the editor's working database is the document's own database, the project is
            // loaded straight into this session. The loaded object IDs are then reported as a
            // count followed by each object's class and handle.
            if (acDocEd.WorkingDatabase == acCurDb) {

                ObjectIdCollection ids = mapProject.DwgFileMgr.LoadProjectInSession(mapProject.TaskId);

                acDocEd.WriteMessage("Number of Ids {0}.\n", ids.Count); 
                
                Editor ed = acDoc.Editor;
                foreach ( ObjectId id in ids ) 
                   ed.WriteMessage("{0}: {1}", id.ObjectClass, id.Handle);

            } else {
                
                // Otherwise the freestanding feature connection is closed and the session switched
                // back to this document. The drawing manager is detached and then re-attached to
                // the active document's database.
                acDocEd.WriteMessage("Freestanding DwgFile.\n");
                mgSession.MapApplication.ActiveProject.DwgFileMgr.FreestandingFeatureConnection.Close();
                //Switch back current database
                acDocEd.Document.SetCurrentSession();
                mgSession.MapApplication.ActiveProject.DwgFileMgr.Detach();
                // The database is read from the active document again after SetCurrentSession, so
                // the attach uses whatever document is active at that moment.
                Database rasDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
                mgSession.MapApplication.ActiveProject.DwgFileMgr.Attach(rasDb.OriginalFileName, rasDb);
                //set the freestanding dwg file name
                mgSession.MapApplication.ActiveProject.DwgFileMgr.FreestandingDwgFile = acCurDb.OriginalFileName;
                // Loading happens only after the freestanding file name has been set to the
                // original drawing. Each loaded object's class name and handle is then written
                // out.
                ObjectIdCollection ids = mgSession.MapApplication.ActiveProject.DwgFileMgr.LoadProjectInSession(mgSession.MapApplication.ActiveProject.TaskId);
                foreach (ObjectId Id in ids)
                    acDocEd.WriteMessage(Id.ObjectClass.Name + ":" + Id.Handle);
            }    
            
        }
    }
}
