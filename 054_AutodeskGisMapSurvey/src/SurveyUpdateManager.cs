/*
 * Writes edited survey table rows back to a feature source, refreshes rows from it, and copies
 * survey points into another feature class. Each changed row goes through SaveRow, which picks one
 * of two paths. If StartBulkUpdates has opened a direct connection, the row goes through cached
 * per-table insert, update, delete and select commands. Otherwise a single command is built and
 * sent through the feature service. Callers are expected to bracket bulk work with
 * StartBulkUpdates and EndBulkUpdates, because the connection, the command cache and the geometry
 * factory exist only between those two calls.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Xml;
using OSGeo.MapGuide;
using OSGeo.FDO.Common;
using System.Collections;
using Autodesk.Gis.Map.Platform;
using OSGeo.FDO.Geometry;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Commands.Feature;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Expression;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Connections.Capabilities;

namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// Turns DataRow states (Added, Modified, Deleted) into feature commands against the survey
    /// schema, and uses the row's table name as the feature class name.
    /// </summary>
    internal class SurveyUpdateManager
    {
        private Hashtable _fdoClassDefinitions;
        /// <summary>
        /// Feature source that every save, refresh and schema lookup targets, except
        /// CreateDomainFeatures, which is given its own target.
        /// </summary>
        private OSGeo.MapGuide.MgResourceIdentifier _featureSourceId;
        /// <summary>
        /// Supplies class definitions for building property lists, and does the table refresh when
        /// no direct connection is open.
        /// </summary>
        private SurveyDataAccess _dataAccess;
        /// <summary>
        /// A non-null value means bulk mode is active; SaveRow and RefreshRow use the
        /// cached-command path only while this is set.
        /// </summary>
        private OSGeo.FDO.Connections.IConnection _fdoConnection;
        /// <summary>
        /// Maps a table name to the CachedFdoObjects for that table; it exists only between
        /// StartBulkUpdates and EndBulkUpdates.
        /// </summary>
        private Hashtable _cachedFdoCommands;
        /// <summary>
        /// Encodes and decodes point geometry for the direct-connection path; it is created and
        /// disposed together with the connection.
        /// </summary>
        private OSGeo.FDO.Geometry.FgfGeometryFactory _geometryFactory;

        /// <summary>
        /// Raised by CommitSave before each feature-service commit; saves made over the direct
        /// connection do not raise it.
        /// </summary>
        public event BeforeCommitSaveHandler BeforeCommitEvent;
        /// <summary>
        /// Raised by CommitSave in its finally block, so it fires even when building or sending the
        /// command throws.
        /// </summary>
        public event AfterCommitSaveHandler AfterCommitEvent;

        /// <summary>
        /// The manager starts outside bulk mode, so saves go through the feature service until
        /// StartBulkUpdates succeeds.
        /// </summary>
        public SurveyUpdateManager(MgResourceIdentifier fsId,
            SurveyDataAccess dataAccess)
        {
            _featureSourceId = fsId;
            _dataAccess = dataAccess;
            _fdoConnection = null;
            _fdoClassDefinitions = new Hashtable();
        }

        /// <summary>
        /// Reads the feature source's resource content on every access and returns the value of its
        /// "File" parameter, or an empty string when no such parameter exists.
        /// </summary>
        public string FileName
        {
            get
            {
                string fileName = "";

                AcMapResourceService rsc =
                     AcMapServiceFactory.GetService(MgServiceType.ResourceService) as AcMapResourceService;

                string xmlContent = rsc.GetResourceContent(_featureSourceId).ToString();
                
                // Create the parameter dictionary for the provider.
                XmlDocument xmldoc = new XmlDocument();
                // With no resolver, the XML parser will not fetch external entities or DTDs named
                // in the resource content.
                xmldoc.XmlResolver = null;
                xmldoc.LoadXml(xmlContent);

                // Each Parameter element is expected to hold a Name child first and its value as
                // the second child.
                XmlNodeList paramList = xmldoc.GetElementsByTagName("Parameter");
                foreach (XmlNode paramElt in paramList)
                {
                    // Only an element whose first child is Name with text "File" matches, and the
                    // first match wins. For example, a Parameter whose children are Name "File"
                    // and Value "C:\a.sdf" yields "C:\a.sdf".
                    if (paramElt.FirstChild.Name.Equals("Name") && paramElt.FirstChild.InnerText.Equals("File"))
                    {
                        // Get the Value string of the parameter.
                        fileName = paramElt.ChildNodes[1].InnerText;
                        break;
                    }
                }

                return fileName;
            }
        }

        /// <summary>
        /// Opens the direct connection through the feature service. If it is already open, the call
        /// does nothing, so repeated calls are harmless.
        /// </summary>
        public void StartBulkUpdates()
        {
            if (_fdoConnection == null)
            {
                try
                {
                    AcMapFeatureService ftSvc =
                        AcMapServiceFactory.GetService(MgServiceType.FeatureService) as
                        AcMapFeatureService;
                    _fdoConnection = ftSvc.GetFdoConnection(_featureSourceId);
                    if (_fdoConnection != null)
                    {
                        // A command cache and a geometry factory are created only for an open
                        // connection. A connection that is not open is disposed, and the manager
                        // stays on the feature-service path.
                        if (_fdoConnection.ConnectionState == OSGeo.FDO.Connections.ConnectionState.ConnectionState_Open)
                        {
                            _cachedFdoCommands = new Hashtable();
                            _geometryFactory = new OSGeo.FDO.Geometry.FgfGeometryFactory();
                        }
                        else
                        {
                            _fdoConnection.Dispose();
                            _fdoConnection = null;
                        }
                    }
                }
                catch
                {
                    // Any failure while opening leaves the manager out of bulk mode, so later
                    // saves quietly fall back to the feature-service path instead of failing.
                    _fdoConnection = null;
                    _cachedFdoCommands = null;
                    _geometryFactory = null;
                }
            }
        }

        /// <summary>
        /// Ends bulk mode: it flushes if the provider supports it, disposes the cached commands and
        /// the geometry factory, and then the using block disposes the connection. Calling it when
        /// not in bulk mode does nothing.
        /// </summary>
        public void EndBulkUpdates()
        {
            if (_fdoConnection != null)
            {
                using (_fdoConnection)
                {
                    using (OSGeo.FDO.Connections.Capabilities.IConnectionCapabilities connCaps = _fdoConnection.ConnectionCapabilities)
                    {
                        // Flushing comes before the cached commands are disposed, so that pending
                        // writes made through those commands reach the store.
                        if (connCaps.SupportsFlush())
                            _fdoConnection.Flush();
                    }
                    CleanCachedCommands();
                    if (_geometryFactory != null)
                        _geometryFactory.Dispose();
                    _geometryFactory = null;
                }
                // The field is cleared after disposal, so SaveRow and RefreshRow return to the
                // feature-service path.
                _fdoConnection = null;
            }
        }

        /// <summary>
        /// Disposes every cached command of every table through ClearContent and drops the cache,
        /// so GetFdo*Command calls made afterwards find no cache.
        /// </summary>
        private void CleanCachedCommands()
        {
            if (_cachedFdoCommands != null)
            {
                foreach (CachedFdoObjects objects in _cachedFdoCommands.Values)
                {
                    objects.ClearContent();
                }
                _cachedFdoCommands.Clear();
                _cachedFdoCommands = null;
            }
        }

        /// <summary>
        /// Unchanged rows are skipped. Every other state is sent on the direct connection if one is
        /// open, or through the feature service otherwise.
        /// </summary>
        public void SaveRow(DataRow row)
        {
            if (row.RowState == DataRowState.Unchanged)
                return;
            if (_fdoConnection != null)
                SaveRowToFdo(row);
            else
                SaveRowToFS(row);
        }

        /// <summary>
        /// Commits one row through CommitSave and then calls AcceptChanges. AcceptChanges removes a
        /// deleted row from its table and sets added or modified rows to Unchanged.
        /// </summary>
        private void SaveRowToFS(DataRow row)
        {
            if (row.RowState == DataRowState.Deleted)
            {
                MgPropertyCollection results = CommitSave(row);
                if (results != null)
                    results.Dispose();
                row.AcceptChanges();
            }
            else // modified
                if (row.RowState == DataRowState.Modified)
                {
                    MgPropertyCollection results = CommitSave(row);
                    if (results != null)
                        results.Dispose();
                    row.AcceptChanges();
                }
                else // new
                    if (row.RowState == DataRowState.Added)
                    {
                        MgPropertyCollection results = CommitSave(row);
                        // For an insert, the first result item is a feature property whose reader
                        // returns the inserted feature. That is how a store-generated object id
                        // gets back into the row.
                        MgFeatureProperty p = (MgFeatureProperty) results.GetItem(0);
                        MgFeatureReader reader = p.GetValue();
                        if (reader != null && reader.ReadNext())
                        {
                            // try to get the new ID, which is used for Lines, Points and Contours
                            if (row.Table.Columns.Contains(SurveyDataAccess.OBJECT_ID_COL_NAME))
                                row[SurveyDataAccess.OBJECT_ID_COL_NAME] =
                                    reader.GetInt32(SurveyDataAccess.OBJECT_ID_COL_NAME);
                        }
                        // The reader and the result collection are released before AcceptChanges,
                        // so the native objects do not outlive the commit.
                        if (reader != null)
                            reader.Close();
                        if (results != null)
                            results.Dispose();
                        row.AcceptChanges();
                    }
        }


        /// <summary>
        /// Saves the row with the command cached for its table. Each call resets the command's
        /// values or filter from this row before it runs.
        /// </summary>
        private void SaveRowToFdo(DataRow row)
        {
            if (row.RowState == DataRowState.Deleted)
            {
                // A delete runs with a filter built from the row's original values, because a
                // deleted row has no readable current version.
                IDelete deleteCommand = GetFdoDeleteCommand(row);
                deleteCommand.Execute();
                row.AcceptChanges();
            }
            else // modified
                if (row.RowState == DataRowState.Modified)
                {
                    IUpdate updateCommand = GetFdoUpdateCommand(row);
                    updateCommand.Execute();
                    row.AcceptChanges();
                }
                else // new
                    if (row.RowState == DataRowState.Added)
                    {
                        // The insert's feature reader gives back the new feature, and its object
                        // id is copied into the row when the table has that column.
                        IInsert insert = GetFdoInsertCommand(row);
                        using (IFeatureReader reader = insert.Execute())
                        {
                            try
                            {
                                if (reader != null && reader.ReadNext())
                                {
                                    // try to get the new ID, which is used for Lines, Points and Contours
                                    if (row.Table.Columns.Contains(SurveyDataAccess.OBJECT_ID_COL_NAME))
                                        row[SurveyDataAccess.OBJECT_ID_COL_NAME] = reader.GetInt32(SurveyDataAccess.OBJECT_ID_COL_NAME);
                                }
                            }
                            finally
                            {
                                if (reader != null)
                                    reader.Close();
                            }
                        }
                        // AcceptChanges runs after the id is stored, so the row ends up Unchanged
                        // and already holds its generated id.
                        row.AcceptChanges();
                    }
        }

        // this is called when the FDO Pool is open and the reader is supposed to be open
        public void RefreshRow(DataRow oldRow)
        {
            // Without a direct connection, the refresh is handed to the data access layer instead.
            if (_fdoConnection == null)
            {
                _dataAccess.RefreshTable(oldRow);
                return;
            }
            DataTable table = oldRow.Table;
            // Rows of tables that have the full-loaded flag column are marked as fully loaded once
            // their data is read.
            bool hasObjectFullLoadedCol = table.Columns.IndexOf(SurveyDataAccess.OBJECT_FULL_LOADED) != -1;
            // Selects by the row's object id, with no property list, so every property of the
            // feature is returned.
            ISelect selectCommand = GetFdoSelectCommand(oldRow);

            using (IFeatureReader reader = selectCommand.Execute())
            {
                // newRow starts as the row being refreshed, so each feature that matches the
                // filter overwrites this same row.
                DataRow newRow = oldRow;
                using (ClassDefinition classDef = reader.GetClassDefinition())
                {
                    using (PropertyDefinitionCollection propDefCol = classDef.Properties)
                    {
                        // Copies each property of the class definition from the current feature
                        // into the row, one property at a time.
                        while (reader.ReadNext())
                        {
                            if (newRow == null)
                                newRow = table.NewRow();
                            if (hasObjectFullLoadedCol)
                                newRow[SurveyDataAccess.OBJECT_FULL_LOADED] = true;
                            foreach (PropertyDefinition propDef in propDefCol)
                            {
                                using (propDef)
                                {
                                    UpdateRowFromFdo(newRow, reader, propDef);
                                }
                            }
                        }
                    }
                }
                reader.Close();
            }
        }

        /// <summary>
        /// Copies one property of the current feature into the row. Geometry becomes the X, Y and Z
        /// columns, and data values go into the column with the same name.
        /// </summary>
        private void UpdateRowFromFdo(DataRow row, IFeatureReader reader, PropertyDefinition prop)
        {
            if (reader.IsNull(prop.Name))
            {
                // A null geometry clears all three coordinate columns, so the row shows no
                // location.
                if (prop.PropertyType == PropertyType.PropertyType_GeometricProperty)
                {
                    row["X"] = DBNull.Value;
                    row["Y"] = DBNull.Value;
                    row["Z"] = DBNull.Value;
                }
                else
                    row[prop.Name] = DBNull.Value;
            }
            else // not null
                if (prop.PropertyType == PropertyType.PropertyType_GeometricProperty)
                {
                    // The geometry arrives as FGF bytes and is decoded with the bulk-mode geometry
                    // factory; this path is reached only while bulk mode is active.
                    byte[] geomValue = reader.GetGeometry(prop.Name);

                    using (IGeometry geom = _geometryFactory.CreateGeometryFromFgf(geomValue))
                    {
                        // Only point geometry is stored in the row. Other geometry types leave X,
                        // Y and Z as they were.
                        IPoint point = geom as IPoint;
                        if (point != null)
                        {
                            using (IDirectPosition pos = point.Position)
                            {
                                row["X"] = pos.X;
                                row["Y"] = pos.Y;
                                // Z is written only when the geometry carries a Z dimension; for a
                                // 2D point the Z column keeps its earlier value.
                                if (((Dimensionality)geom.Dimensionality & Dimensionality.Dimensionality_Z) == Dimensionality.Dimensionality_Z)
                                    row["Z"] = pos.Z;
                            }
                        }
                    }
                }
                else
                    if (prop.PropertyType == PropertyType.PropertyType_DataProperty)
                    {
                        DataPropertyDefinition dataProp = prop as DataPropertyDefinition;
                        // Each FDO data type is read with the matching reader getter, so the boxed
                        // value in the row has that CLR type.
                        switch (dataProp.DataType)
                        {
                            // BLOB, CLOB and any type not listed leave the column untouched.
                            default:
                            case DataType.DataType_BLOB:
                            case DataType.DataType_CLOB:
                                break;
                            case DataType.DataType_Boolean:
                                row[prop.Name] = reader.GetBoolean(prop.Name);
                                break;
                            case DataType.DataType_Byte:
                                row[prop.Name] = reader.GetByte(prop.Name);
                                break;
                            case DataType.DataType_DateTime:
                                row[prop.Name] = reader.GetDateTime(prop.Name);
                                break;
                            case DataType.DataType_Decimal:
                            // Decimal values are read as double, so the column gets a double
                            // rather than a decimal.
                            case DataType.DataType_Double:
                                row[prop.Name] = reader.GetDouble(prop.Name);
                                break;
                            case DataType.DataType_Int16:
                                row[prop.Name] = reader.GetInt16(prop.Name);
                                break;
                            case DataType.DataType_Int32:
                                row[prop.Name] = reader.GetInt32(prop.Name);
                                break;
                            case DataType.DataType_Int64:
                                row[prop.Name] = reader.GetInt64(prop.Name);
                                break;
                            case DataType.DataType_Single:
                                row[prop.Name] = reader.GetSingle(prop.Name);
                                break;
                            case DataType.DataType_String:
                                row[prop.Name] = reader.GetString(prop.Name);
                                break;
                        }
                    }
        }

        /// <summary>
        /// Sends one insert, update or delete through the feature service and returns its results.
        /// The caller must dispose the result collection.
        /// </summary>
        private MgPropertyCollection CommitSave(DataRow row)
        {
            AcMapFeatureService ftSvc =
                AcMapServiceFactory.GetService(MgServiceType.FeatureService) as
                AcMapFeatureService;
            MgPropertyCollection results = null;
            try
            {
                // The before-commit event fires before the command is built, so a handler runs
                // even when the row state maps to no command.
                if (BeforeCommitEvent != null)
                    BeforeCommitEvent(this);
                MgFeatureCommandCollection cmdCol = new MgFeatureCommandCollection();
                MgFeatureCommand cmd = null;

                // The branch is chosen by row state: Deleted builds a delete filtered on original
                // key values, Modified builds an update filtered on current key values, and Added
                // builds an insert.
                if (row.RowState == DataRowState.Deleted)
                {
                    cmd = BuildDelete(row);
                }
                else // modified
                    if (row.RowState == DataRowState.Modified)
                    {
                        cmd = BuildUpdate(row);
                    }
                    else // new
                        if (row.RowState == DataRowState.Added)
                        {
                            cmd = BuildInsert(row);
                        }
                // Unchanged or detached rows produce no command. The method then returns null, and
                // the finally block still raises the after-commit event.
                if (cmd == null)
                {
                    Debug.Assert(false);
                    return null;
                }
                // The collection and the command are registered with SurveyGuardDisposeManager
                // under the key "SaveRow" for the length of the update, and that key is always
                // cleared in finally.
                cmdCol.Add(cmd);
                // guard the call to AC3D
                SurveyGuardDisposeManager.GuardObject("SaveRow", cmdCol);
                SurveyGuardDisposeManager.GuardObject("SaveRow", cmd);
                // The false argument asks the feature service not to run the commands as one
                // transaction.
                results = ftSvc.UpdateFeatures(_featureSourceId, cmdCol, false);
                cmd.Dispose();
                cmdCol.Dispose();
            }
            finally
            {
                // clear the call to AC3D
                SurveyGuardDisposeManager.ClearGuarded("SaveRow");
                // The after-commit event fires on success, on early return and on exception alike.
                if (AfterCommitEvent != null)
                    AfterCommitEvent(this);
            }
            return results;
        }

        /// <summary>
        /// Returns the row's value boxed as the column's own numeric or boolean type. Any other
        /// column type is parsed as a double from its string form, and null is returned when that
        /// parse fails. For example, a decimal 3.5 becomes the double 3.5.
        /// </summary>
        private object GetNumber(DataColumn col, DataRow row)
        {
            // Each branch unboxes with the column's exact type, so the cell must actually hold
            // that type.
            if (col.DataType == typeof(double))
                return (double)row[col.Ordinal];
            if (col.DataType == typeof(long))
                return (long)row[col.Ordinal];
            if (col.DataType == typeof(int))
                return (int)row[col.Ordinal];
            if (col.DataType == typeof(short))
                return (short)row[col.Ordinal];
            if (col.DataType == typeof(bool))
                return (bool)row[col.Ordinal];
            // This fallback covers types such as decimal or string columns that hold numbers.
            double value;
            if (double.TryParse(Convert.ToString(row[col.Ordinal]), out value))
                return value;
            return null;
        }

        /// <summary>
        /// Builds a feature-service property of the type given by propType; the numeric codes
        /// follow the inline labels. A null value becomes a typed property that holds a placeholder
        /// and is flagged null. BLOB, CLOB, feature and geometry codes, and string or date codes
        /// whose column type does not match, return null.
        /// </summary>
        private MgProperty BuildProperty(string propName, DataColumn col, DataRow row, int propType, bool isNull)
        {
            MgNullableProperty property = null;

            // In each null branch the placeholder value is never read, because SetNull(true) marks
            // the property as having no value.
            switch (propType)
            {
                case 1: // boolean
                    // Example: a null boolean column becomes a boolean property with value false
                    // and the null flag set.
                    if (isNull)
                    {
                        property = new MgBooleanProperty(propName, false);
                        property.SetNull(true);
                    }
                    else
                        property = new MgBooleanProperty(propName, (bool)GetNumber(col, row));
                    break;
                case 4: // single
                    if (isNull)
                    {
                        property = new MgSingleProperty(propName, Single.NaN);
                        property.SetNull(true);
                    }
                    else
                        property = new MgSingleProperty(propName, Convert.ToSingle(GetNumber(col, row)));
                    break;
                case 5: // double
                    if (isNull)
                    {
                        property = new MgDoubleProperty(propName, Double.NaN);
                        property.SetNull(true);
                    }
                    else
                        property = new MgDoubleProperty(propName, (double)GetNumber(col, row));
                    break;
                case 6: // int16
                    if (isNull)
                    {
                        property = new MgInt16Property(propName, Int16.MaxValue);
                        property.SetNull(true);
                    }
                    else
                        property = new MgInt16Property(propName, (short)GetNumber(col, row));
                    break;
                case 7: // int32
                    if (isNull)
                    {
                        property = new MgInt32Property(propName, Int32.MaxValue);
                        property.SetNull(true);
                    }
                    else
                        property = new MgInt32Property(propName, Convert.ToInt32(GetNumber(col, row)));
                    break;
                case 8: // int64
                    if (isNull)
                    {
                        property = new MgInt64Property(propName, Int64.MaxValue);
                        property.SetNull(true);
                    }
                    else
                        property = new MgInt64Property(propName, (long)GetNumber(col, row));
                    break;
                case 9: // string
                    // A string property is built only from a column whose type is string, and the
                    // cell is used as-is.
                    if (col.DataType == typeof(string))
                    {
                        if (isNull)
                        {
                            property = new MgStringProperty(propName, "");
                            property.SetNull(true);
                        }
                        else
                            property = new MgStringProperty(propName, row[col.Ordinal] as string);
                    }
                    break;
                case 3: // date
                    // For a null date, the current time only fills the constructor; the property
                    // is then flagged null. Each part of the date is narrowed to Int16, and
                    // milliseconds are passed in the last slot.
                    if (col.DataType == typeof (DateTime))
                    {
                        DateTime time = isNull ? DateTime.Now : (DateTime) row[col.Ordinal];
                        MgDateTime t = new MgDateTime((Int16)time.Year, (Int16)time.Month, (Int16)time.Day,
                                                      (Int16)time.Hour, (Int16)time.Minute, (Int16)time.Second,
                                                      (Int16)time.Millisecond);
                        property = new MgDateTimeProperty(propName, t);
                        if (isNull)
                            property.SetNull(true);
                    }
                    break;
                // These types are not written from table columns, so no property is produced.
                case 10: // blob
                    break;
                case 11: // clob
                    break;
                case 12: // feature
                    break;
                case 13: // geometry
                    break;
            }

            return property;
        }

        /// <summary>
        /// Encodes the row's X and Y, plus Z when allowed, as an AGF point property. The caller
        /// must make sure X and Y are not null.
        /// </summary>
        private MgGeometryProperty BuildGeometryProperty(string propName, DataRow row, bool hasElevation)
        {
            // Create a wkb point
            double x, y;
            // Z stays at zero, and the point stays 2D, unless the row has a Z value and the target
            // class has elevation. For example, X 10, Y 20, Z 5 with hasElevation false gives the
            // 2D point (10, 20).
            double z = 0.0;
            bool has3d = false;

            // construct the points
            x = (double)row["X"];
            y = (double)row["Y"];
            if (!row.IsNull("Z"))
            {
                if (hasElevation)
                {
                    has3d = true;
                    z = (double)row["Z"];
                }
            }
            
            // Coordinate and point objects come from a new factory on each call; the only result
            // kept is the AGF byte reader.
            MgGeometryFactory geometryFactory = new MgGeometryFactory();
            MgCoordinate pt;
            if (has3d)
                pt = geometryFactory.CreateCoordinateXYZ(x, y, z);
            else
                pt = geometryFactory.CreateCoordinateXY(x, y);

            //Create a point geometry with the created coordinates
            MgGeometry mgPoint = geometryFactory.CreatePoint(pt);

            // Get the agf representation of a point
            //
            MgAgfReaderWriter geomWriter = new MgAgfReaderWriter();
            // The writer turns the point into AGF bytes, which the geometry property carries.
            MgByteReader bytes = geomWriter.Write(mgPoint);

            return new MgGeometryProperty(propName, bytes);
        }

        /// <summary>
        /// Used for inserts into the survey class: every property is a candidate, elevation is
        /// allowed, and null values are left out.
        /// </summary>
        private MgPropertyCollection BuildPropertyValueCollection(DataRow row)
        {
            return BuildPropertyValueCollection(row, true, null, false);
        }

        /// <summary>
        /// Used by CreateDomainFeatures: only properties present in the map are written, under
        /// their mapped names, and null values are left out.
        /// </summary>
        private MgPropertyCollection BuildPropertyValueCollection(DataRow row, bool hasElevation, Hashtable propertyMap)
        {
            return BuildPropertyValueCollection(row, hasElevation, propertyMap, false);
        }

        /// <summary>
        /// Builds the property list for one row from the class definition of the row's table.
        /// Properties that exist only as table columns, such as X and Y, are never added directly;
        /// the class's geometry property is built from them instead.
        /// </summary>
        private MgPropertyCollection BuildPropertyValueCollection(DataRow row, bool hasElevation, Hashtable propertyMap, bool isUpdate)
        {
            MgPropertyCollection propertyValues = new MgPropertyCollection();
            DataTable table = row.Table;
            MgPropertyDefinitionCollection props = GetProperties(table.TableName);
            string colName;
            
            // loop thru all the props to add to the row
            // ignoring properties only in the table itself (like X and Y)
            foreach (MgPropertyDefinition prop in props)
            {
                // With a map, keys are property names of the survey class and values are the
                // property names written to the target. A property missing from the map is
                // skipped.
                if (propertyMap == null)
                    colName = prop.Name;
                else
                {
                    if (!propertyMap.Contains(prop.Name))
                        continue;
                    colName = (string)propertyMap[prop.Name];
                }
                // Geometry is added only when both X and Y are set, so a row with no location
                // writes no geometry.
                if (prop.GetPropertyType() == MgFeaturePropertyType.GeometricProperty)
                {
                    if (!row.IsNull("X") && !row.IsNull("Y"))
                        propertyValues.Add(BuildGeometryProperty(colName, row, hasElevation));
                }
                else
                    if (table.Columns.Contains(prop.Name))
                    {
                        DataColumn col = table.Columns[prop.Name];
                        bool isNull = row.IsNull(col.Ordinal);
                        // Inserts leave out null columns, while updates keep them so that the
                        // stored value gets cleared to null.
                        if (!isNull || isUpdate)
                        {
                            // Auto-increment columns are never sent, so the store assigns or keeps
                            // their values.
                            if (!col.AutoIncrement) // skip the auto increment columns
                            {
                                MgDataPropertyDefinition dataProp = (MgDataPropertyDefinition)prop;
                                propertyValues.Add(BuildProperty(colName, col, row, dataProp.DataType, isNull));
                            }
                        }
                    }
            }

            return propertyValues;
        }

        /// <summary>
        /// Returns the property definitions of the class whose name matches the table name, as
        /// reported by the data access layer.
        /// </summary>
        private MgPropertyDefinitionCollection GetProperties(string className)
        {
            MgClassDefinition classDef =
                   _dataAccess.GetClassDefinition(className); 
            return classDef.GetProperties();
        }

        /// <summary>
        /// The class name is qualified with the survey schema name, in the form schema:table.
        /// </summary>
        private MgInsertFeatures BuildInsert(DataRow row)
        {
            return new MgInsertFeatures(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + row.Table.TableName,
                BuildPropertyValueCollection(row));
        }

        /// <summary>
        /// Returns this table's cached insert command with its values set from the row. The first
        /// use builds the full value list, and later uses only replace values in that list. Outside
        /// bulk mode the result is null.
        /// </summary>
        private IInsert GetFdoInsertCommand(DataRow row)
        {
            IInsert insertCommand = null;
            if (_cachedFdoCommands == null)
                return insertCommand; // the user has forgotten to call StartBulkUpdates
            string tableName = row.Table.TableName;
            CachedFdoObjects objects = _cachedFdoCommands[tableName] as CachedFdoObjects;
            // A CachedFdoObjects entry may already exist for the table with only some commands
            // filled in, so it is reused and the missing insert is added to it.
            if (objects == null || objects._insert == null)
            {
                insertCommand = _fdoConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Insert) as IInsert;
                insertCommand.SetFeatureClassName(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + row.Table.TableName);
                if (objects == null)
                    objects = new CachedFdoObjects();
                objects._insert = insertCommand;
                _cachedFdoCommands[tableName] = objects;
                // Building the list also refills the shared index list, which the update command
                // reuses for the same table.
                using (PropertyValueCollection propertyValues = insertCommand.PropertyValues)
                {
                    BuildFdoPropertyValueCollection(row, propertyValues, objects._insertIdxs);
                }
            }
            else
            {
                insertCommand = objects._insert;
                using (PropertyValueCollection propertyValues = insertCommand.PropertyValues)
                {
                    // An empty value list means nothing has been built yet. Otherwise the values
                    // are replaced in place through the index list, which avoids rebuilding the
                    // collection for each row.
                    if (propertyValues.Count == 0)
                        BuildFdoPropertyValueCollection(row, propertyValues, objects._insertIdxs);
                    else // the mixed insert and update only changes the existing property values value expression
                        UpdateFdoPropertyValueCollection(row, propertyValues, objects._insertIdxs);
                }
            }
            return insertCommand;
        }

        /// <summary>
        /// Encodes the row's point as an FGF geometry value. Z is included whenever the Z column is
        /// not null, with no check on the target class's elevation.
        /// </summary>
        private GeometryValue BuildGeometryValue(DataRow row)
        {
            using (IDirectPosition pos = row.IsNull("Z") ? 
                _geometryFactory.CreatePositionXY((double) row["X"], (double) row["Y"]) :
                _geometryFactory.CreatePositionXYZ((double) row["X"], (double) row["Y"], (double) row["Z"]))
            {
                using (IPoint point = _geometryFactory.CreatePoint(pos))
                {
                    return new GeometryValue(_geometryFactory.GetFgf(point));
                }
            }
        }

        /// <summary>
        /// Overwrites the value at each recorded position with this row's data. It walks the
        /// properties in the same order, and with the same skipping rules, as
        /// BuildFdoPropertyValueCollection, so idxs[i] lines up with the entry that was built for
        /// that property.
        /// </summary>
        private void UpdateFdoPropertyValueCollection(DataRow row, PropertyValueCollection propertyValues, List<int> idxs)
        {
            DataTable table = row.Table;
            // i counts only the properties that received an entry when the list was built.
            // Geometry always did, and data properties did only if their column exists and is not
            // auto-incremented.
            int i = 0;
            MgPropertyDefinitionCollection props = GetProperties(table.TableName);
            string colName;
            foreach (MgPropertyDefinition prop in props)
            {
                colName = prop.Name;
                if (prop.GetPropertyType() == MgFeaturePropertyType.GeometricProperty)
                {
                    // Positions past the end of the collection are skipped, so a list with fewer
                    // entries does not cause an out-of-range access.
                    int idx = idxs[i++];
                    if (idx < propertyValues.Count)
                    {
                        // A missing X or Y clears the geometry value rather than leaving the
                        // previous row's point in place.
                        if (row.IsNull("X") || row.IsNull("Y"))
                        {
                            using (PropertyValue propValue = propertyValues[idx])
                            {
                                propValue.Value = null;
                            }
                        }
                        else
                        {
                            using (GeometryValue value = BuildGeometryValue(row))
                            {
                                using (PropertyValue propValue = propertyValues[idx])
                                {
                                    propValue.Value = value;
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Example: with properties Geom, Id (auto-increment) and Name, the list is [0,
                    // 1]. Geom uses index 0, Id is skipped without advancing i, and Name uses
                    // index 1.
                    DataColumn col = table.Columns[colName];
                    if (col != null && !col.AutoIncrement)
                    {
                        int idx = idxs[i++];
                        if (idx < propertyValues.Count)
                        {
                            bool isNull = row.IsNull(col.Ordinal);
                            MgDataPropertyDefinition dataProp = (MgDataPropertyDefinition)prop;
                            using (ValueExpression value = BuildFdoPropertyValue(col, row, dataProp.DataType, isNull))
                            {
                                using (PropertyValue propValue = propertyValues[idx])
                                {
                                    propValue.Value = value;
                                }
                            }
                        }
                    }
                }
            }            
        }

        /// <summary>
        /// Rebuilds the value list and the index list together from scratch, in property order.
        /// Entry k in the value list corresponds to idxs[k] == k.
        /// </summary>
        private void BuildFdoPropertyValueCollection(DataRow row, PropertyValueCollection propertyValues, List<int> idxs)
        {
            // Both lists are cleared first, so they always describe the same set of entries.
            propertyValues.Clear();
            idxs.Clear();
            DataTable table = row.Table;
            int i = 0;
            MgPropertyDefinitionCollection props = GetProperties(table.TableName);
            string colName;
            foreach (MgPropertyDefinition prop in props)
            {
                colName = prop.Name;
                if (prop.GetPropertyType() == MgFeaturePropertyType.GeometricProperty)
                {
                    // Geometry always gets an entry; when X or Y is missing, the entry holds no
                    // value.
                    idxs.Add(i++);
                    if (row.IsNull("X") || row.IsNull("Y"))
                    {
                        using (PropertyValue propValue = new PropertyValue(colName, null))
                        {
                            propertyValues.Add(propValue);
                        }
                    }
                    else
                    {
                        using (GeometryValue value = BuildGeometryValue(row))
                        {
                            using (PropertyValue propValue = new PropertyValue(prop.Name, value))
                            {
                                propertyValues.Add(propValue);
                            }
                        }
                    }
                }
                else
                {
                    DataColumn col = table.Columns[colName];
                    // Columns that are missing or auto-incremented get no entry and no index.
                    // UpdateFdoPropertyValueCollection applies the same test so that the two stay
                    // aligned.
                    if (col != null && !col.AutoIncrement)
                    {
                        idxs.Add(i++);
                        bool isNull = row.IsNull(col.Ordinal);
                        MgDataPropertyDefinition dataProp = (MgDataPropertyDefinition)prop;
                        using (PropertyValue property = BuildFdoProperty(colName, col, row, dataProp.DataType, isNull))
                        {
                            propertyValues.Add(property);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Wraps a single converted value in a named FDO property value.
        /// </summary>
        private PropertyValue BuildFdoProperty(string propName, DataColumn col, DataRow row, 
            int propType, bool isNull)
        {

            using (ValueExpression value = BuildFdoPropertyValue(col, row, propType, isNull))
            {
                return new PropertyValue(propName, value);
            }
        }

        /// <summary>
        /// Converts the cell to an FDO value expression using the same numeric type codes as
        /// BuildProperty. Null cells, and any code not listed, give a null expression.
        /// </summary>
        private ValueExpression BuildFdoPropertyValue(DataColumn col, DataRow row,
                int propType, bool isNull)
        {
            ValueExpression value = null;

            // A null cell returns no expression, which leaves the property value empty and so
            // writes null.
            if (isNull)
                return value;

            // The Convert calls accept any convertible cell type. For example, an int32 code with
            // a cell holding the long 7 becomes Int32Value 7.
            switch (propType)
            {
                case 9: // string
                    value = new StringValue(Convert.ToString(row[col.Ordinal]));
                    break;
                case 5: // double
                    value = new DoubleValue(Convert.ToDouble(row[col.Ordinal]));
                    break;
                case 8: // int64
                    value = new Int64Value(Convert.ToInt64(row[col.Ordinal]));
                    break;
                case 7: // int32
                    value = new Int32Value(Convert.ToInt32(row[col.Ordinal]));
                    break;
                case 6: // int16
                    value = new Int16Value(Convert.ToInt16(row[col.Ordinal]));
                    break;
                case 1: // boolean
                    value = new BooleanValue(Convert.ToBoolean(row[col.Ordinal]));
                    break;
                case 4: // single
                    value = new SingleValue(Convert.ToSingle(row[col.Ordinal]));
                    break;
                case 3: // date
                    value = new DateTimeValue(Convert.ToDateTime(row[col.Ordinal]));
                    break;
            }

            return value;
        }

        /// <summary>
        /// Builds a filter from the row's current key values. Point-group membership rows are keyed
        /// by group id and point id; every other table is keyed by object id. For example, group 3
        /// and point 17 give the group column name "=3 AND" followed by the point column name
        /// "=17".
        /// </summary>
        private string UpdateFilter(DataRow row)
        {
            if (row.Table.TableName == SurveyPointGroup.POINTGROUPLIST_NAME)
            {
                return
                    string.Format("{0}={1:d} AND {2}={3:d}",
                                  SurveyPointGroup.GROUPID_NAME, row[SurveyPointGroup.GROUPID_NAME],
                                  SurveyPointGroup.POINTID_NAME, row[SurveyPointGroup.POINTID_NAME]);
            }
            else
                return string.Format(SurveyDataAccess.OBJECT_ID_COL_NAME + "={0:d}", row[SurveyDataAccess.OBJECT_ID_COL_NAME]);
        }

        /// <summary>
        /// The update writes every property, including nulls, and the filter picks the feature by
        /// the row's current key.
        /// </summary>
        private MgUpdateFeatures BuildUpdate(DataRow row)
        {
            return new MgUpdateFeatures(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + row.Table.TableName,
                BuildPropertyValueCollection(row, true, null, true),
                UpdateFilter(row));
        }

        /// <summary>
        /// Returns this table's cached update command with its values and filter set from the row;
        /// outside bulk mode the result is null.
        /// </summary>
        private IUpdate GetFdoUpdateCommand(DataRow row)
        {
            IUpdate updateCommand = null;
            if (_cachedFdoCommands == null)
                return updateCommand; // the user has forgotten to call StartBulkUpdates
            string tableName = row.Table.TableName;
            CachedFdoObjects objects = _cachedFdoCommands[tableName] as CachedFdoObjects;
            // A new update command gets a full value list built from the row, and that build also
            // resets the shared index list.
            if (objects == null || objects._update == null)
            {
                updateCommand = _fdoConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Update) as IUpdate;
                updateCommand.SetFeatureClassName(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + row.Table.TableName);
                if (objects == null )
                    objects = new CachedFdoObjects();
                objects._update = updateCommand;
                _cachedFdoCommands[tableName] = objects;
                using (PropertyValueCollection propertyValues = updateCommand.PropertyValues)
                {
                    // we use the insert property indexes because they are the full set of properties
                    BuildFdoPropertyValueCollection(row, propertyValues, objects._insertIdxs);
                }
            }
            else
            {
                updateCommand = objects._update;
                using (PropertyValueCollection propertyValues = updateCommand.PropertyValues)
                {
                    if (updateCommand.PropertyValues.Count == 0)
                        BuildFdoPropertyValueCollection(row, propertyValues, objects._insertIdxs);
                    else // the mixed insert and update only changes the existing property values value expression
                        UpdateFdoPropertyValueCollection(row, propertyValues, objects._insertIdxs);
                }
            }
            // The filter is set on every call because the cached command is shared by all rows of
            // the table.
            updateCommand.SetFilter(UpdateFilter(row));
            return updateCommand;
        }

        /// <summary>
        /// Returns this table's cached select command, filtered to the row's object id, with no
        /// property names so that all properties are read.
        /// </summary>
        private ISelect GetFdoSelectCommand(DataRow row)
        {
            ISelect selectCommand = null;
            if (_cachedFdoCommands == null)
                return selectCommand; // the user has forgotten to call StartBulkUpdates
            string tableName = row.Table.TableName;
            CachedFdoObjects objects = _cachedFdoCommands[tableName] as CachedFdoObjects;
            if (objects == null || objects._select == null)
            {
                selectCommand = _fdoConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Select) as ISelect;
                selectCommand.SetFeatureClassName(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + row.Table.TableName);
                if (objects == null)
                    objects = new CachedFdoObjects();
                objects._select = selectCommand;
                _cachedFdoCommands[tableName] = objects;
            }
            else
            {
                selectCommand = objects._select;
            }
            // The filter uses the row's current object id, so the row must not be in the Deleted
            // state.
            string filter = string.Format(SurveyDataAccess.OBJECT_ID_COL_NAME + "={0:d}", row[SurveyDataAccess.OBJECT_ID_COL_NAME]);
            selectCommand.SetFilter(filter);
            // Clearing the property list each time makes the select return every property of the
            // class.
            selectCommand.PropertyNames.Clear();
            return selectCommand;
        }

        /// <summary>
        /// Same key choice as UpdateFilter, but read from the Original version, because a deleted
        /// row's current values cannot be read.
        /// </summary>
        private string DeleteFilter(DataRow row)
        {
            // Point-group membership rows need both ids, since one point can belong to several
            // groups.
            if (row.Table.TableName == SurveyPointGroup.POINTGROUPLIST_NAME)
            {
                return
                    string.Format("{0}={1:d} AND {2}={3:d}",
                                  SurveyPointGroup.GROUPID_NAME, row[SurveyPointGroup.GROUPID_NAME, DataRowVersion.Original],
                                  SurveyPointGroup.POINTID_NAME, row[SurveyPointGroup.POINTID_NAME, DataRowVersion.Original]);
            }
            else
                return string.Format(SurveyDataAccess.OBJECT_ID_COL_NAME + "={0:d}", row[SurveyDataAccess.OBJECT_ID_COL_NAME, DataRowVersion.Original]);
        }

        /// <summary>
        /// The delete needs no property values, only the class name and the original-key filter.
        /// </summary>
        private MgDeleteFeatures BuildDelete(DataRow row)
        {
            return new MgDeleteFeatures(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + row.Table.TableName,
                DeleteFilter(row));
        }

        /// <summary>
        /// Returns this table's cached delete command with its filter set from the row's original
        /// key; outside bulk mode the result is null.
        /// </summary>
        private IDelete GetFdoDeleteCommand(DataRow row)
        {
            IDelete deleteCommand = null;
            if (_cachedFdoCommands == null)
                return deleteCommand; // the user has forgotten to call StartBulkUpdates
            string tableName = row.Table.TableName;
            CachedFdoObjects objects = _cachedFdoCommands[tableName] as CachedFdoObjects;
            if (objects == null ||objects._delete == null)
            {
                deleteCommand = _fdoConnection.CreateCommand(OSGeo.FDO.Commands.CommandType.CommandType_Delete) as IDelete;
                deleteCommand.SetFeatureClassName(SurveyDataAccess.SURVEY_SCHEMA_NAME + ":" + row.Table.TableName);
                if (objects == null)
                    objects = new CachedFdoObjects();
                objects._delete = deleteCommand;
                _cachedFdoCommands[tableName] = objects;
            }
            else
            {
                deleteCommand = objects._delete;
            }
            // Resetting the filter on each call keeps the cached command aimed at the current row.
            deleteCommand.SetFilter(DeleteFilter(row));
            return deleteCommand;
        }

        /// <summary>
        /// Inserts each survey point's data into the given class of another feature source,
        /// renaming properties through propertyMap. It sends the inserts through the feature
        /// service in batches of ten.
        /// </summary>
        public void CreateDomainFeatures(string targetFSID, string className, Hashtable propertyMap,
            SurveyPointCollection points)
        {
            MgResourceIdentifier targetFsId = new MgResourceIdentifier(targetFSID);
            AcMapFeatureService ftSvc =
                   AcMapServiceFactory.GetService(MgServiceType.FeatureService) as
                   AcMapFeatureService;
            MgFeatureCommandCollection cmdCol = new MgFeatureCommandCollection();
            List<MgInsertFeatures> batch = new List<MgInsertFeatures>();
            // count tracks how many inserts are waiting. Example: 23 points are sent as 10, then
            // 10, then the last 3 after the loop.
            int count = 0;
            foreach (SurveyPoint point in points)
            {
                count++;
                // The target schema is described again for every point, and the result decides
                // whether Z is written.
                bool hasElevation = TargetClassHasElevation(targetFsId, className);
                MgInsertFeatures insert = new MgInsertFeatures(className,
                    BuildPropertyValueCollection(point.Data, hasElevation, propertyMap));
                cmdCol.Add(insert);
                batch.Add(insert);
                // After each batch the results are released, the collection is cleared and the
                // sent commands are disposed, so each later batch holds only new commands.
                if (count == 10)
                {
                    // batch process it by 10
                    ReleaseResults(ftSvc.UpdateFeatures(targetFsId, cmdCol, false));
                    cmdCol.Clear();
                    ReleaseCommands(batch);
                    count = 0;
                }
            }
            // The remaining partial batch is sent only if it is non-empty. The final cleanup runs
            // even when nothing is left over.
            if (count != 0)
                ReleaseResults(ftSvc.UpdateFeatures(targetFsId, cmdCol, false));
            cmdCol.Clear();
            ReleaseCommands(batch);
            cmdCol.Dispose();
        }

        /// <summary>
        /// Closes the feature reader inside each result item, then disposes the collection. A null
        /// result does nothing.
        /// </summary>
        private static void ReleaseResults(MgPropertyCollection results)
        {
            if (results == null)
                return;
            for (int i = 0; i < results.GetCount(); i++)
            {
                MgFeatureProperty p = results.GetItem(i) as MgFeatureProperty;
                if (p != null)
                {
                    MgFeatureReader reader = p.GetValue();
                    if (reader != null)
                        reader.Close();
                }
            }
            results.Dispose();
        }

        /// <summary>
        /// Disposes every insert command of a sent batch and empties the list, so it can be reused
        /// for the next batch.
        /// </summary>
        private static void ReleaseCommands(List<MgInsertFeatures> batch)
        {
            foreach (MgInsertFeatures cmd in batch)
                cmd.Dispose();
            batch.Clear();
        }

        /// <summary>
        /// Reports whether the named class's first geometric property has elevation. It returns
        /// false when the source has no schema, the class is not found, or the class has no
        /// geometric property.
        /// </summary>
        private bool TargetClassHasElevation(MgResourceIdentifier resId, string className)
        {
            AcMapFeatureService ftSvc =
                  AcMapServiceFactory.GetService(MgServiceType.FeatureService) as
                  AcMapFeatureService;
            // An empty schema name describes every schema, but only the first schema returned is
            // searched.
            MgFeatureSchemaCollection schemas = ftSvc.DescribeSchema(resId, "");
            if (schemas.Count == 0)
                return false;
            // Class names are matched exactly, including case.
            MgFeatureSchema schema = schemas[0];
            foreach (MgClassDefinition classDef in schema.GetClasses())
            {
                if (classDef.Name.Equals(className))
                {
                    // The first geometric property found decides the answer; any later ones are
                    // not checked.
                    foreach (MgPropertyDefinition propDef in classDef.GetProperties())
                    {
                        if (propDef.PropertyType == MgFeaturePropertyType.GeometricProperty)
                            return ((MgGeometricPropertyDefinition) propDef).HasElevation;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Per-table cache that holds at most one command of each kind, together with the
        /// value-index list shared by the insert and update commands.
        /// </summary>
        private class CachedFdoObjects
        {
            public IInsert _insert;
            public IDelete _delete;
            public IUpdate _update;
            public ISelect _select;
            /// <summary>
            /// Positions of property values in the insert and update value lists, in property
            /// order. It is rebuilt by BuildFdoPropertyValueCollection and read by
            /// UpdateFdoPropertyValueCollection.
            /// </summary>
            public List<int> _insertIdxs = new List<int>();

            public CachedFdoObjects()
            {
                _insert = null;
                _delete = null;
                _update = null;
                _select = null;
            }

            /// <summary>
            /// Disposes each command that is present, nulls its slot and empties the index list. It
            /// is called from CleanCachedCommands when bulk mode ends.
            /// </summary>
            public void ClearContent()
            {
                _insertIdxs.Clear();
                if (_insert != null)
                    _insert.Dispose();
                _insert = null;
                if (_delete != null)
                    _delete.Dispose();
                _delete = null;
                if (_update != null)
                    _update.Dispose();
                _update = null;
                if (_select != null)
                    _select.Dispose();
                _select = null;
            }
        }
    };
}
