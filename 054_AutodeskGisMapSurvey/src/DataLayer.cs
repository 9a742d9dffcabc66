/*
 * Copies survey features from one feature source into ADO.NET DataTables and provides small typed
 * lists. SurveyDataAccess looks up each table's class definition by the table name in the survey
 * schema and caches it. It then queries the feature service and maps each reader record onto a
 * DataRow, with every LoadTable overload passing through to the five-argument one. The public
 * calls choose the query: LoadAllData fills every table, RefreshTable rereads one existing row in
 * place, LoadObject appends rows for one id, and GetPoints returns only ids.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

using OSGeo.MapGuide;

using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey
{
  internal class SurveyDataAccess
  {

    #region Member Data

    MgResourceIdentifier _featureSourceId;
    /// <summary>
    /// Class definitions keyed by class name; entries are only added, so a definition fetched once
    /// is reused for the lifetime of this object.
    /// </summary>
    Hashtable _fdoClassDefinitions;

    #endregion

    #region Public static members
    
    public static string SURVEY_ID_COL_NAME = "SurveyId";
    public static string DS_KEY_NAME = "SurveyUpdateManager";
    public static string OBJECT_ID_COL_NAME = "ObjectId";
    public static string SURVEY_SCHEMA_NAME = "Survey";
    public static string PROJECT_ID_COL_NAME = "ProjectId";
    public static string OBJECT_NAME_COL_NAME = "Name";
    public static string DIRECT_UPDATE_STATUS = "IDirectUpdateModeStatus";
    public static string OBJECT_FULL_LOADED = "FullyLoaded";

    #endregion

    public SurveyDataAccess(MgResourceIdentifier fsId)
    {
        _featureSourceId = fsId;
      _fdoClassDefinitions = new Hashtable();
    }

    public MgClassDefinition GetClassDefinition(string className)
    {
      MgClassDefinition fdoClass;

      // A cache hit returns the stored definition without a service call. A miss queries the
      // survey schema of the feature source, throws if the class is absent, and stores the result
      // so the next call hits.
      if (_fdoClassDefinitions.Contains(className))
      {
          fdoClass =  (MgClassDefinition)_fdoClassDefinitions[className];
      }
      else
      {          
          Platform.AcMapFeatureService feaSvc = Platform.AcMapServiceFactory.GetService(
                MgServiceType.FeatureService) as Platform.AcMapFeatureService;
          fdoClass = feaSvc.GetClassDefinition(_featureSourceId, 
                                               SURVEY_SCHEMA_NAME, 
                                               className);
          if (fdoClass == null)
          {
            throw new Exception(string.Format(LocalizedStrings.GetString("EngClassNotFound"), className));
          }
          _fdoClassDefinitions.Add(className, fdoClass);
      }         

      return  fdoClass;
    }     
    
      
    #region private table loading methods

    void LoadTable(DataTable dt)
    {
      LoadTable(dt, new MgFeatureQueryOptions(), null, false);
    }

    void LoadTable(DataTable dt, MgFeatureQueryOptions options)
    {
      LoadTable(dt, options, null, false);
    }

    void LoadTable(DataTable dt, MgFeatureQueryOptions options, bool isPartialLoad)
    {
        LoadTable(dt, options, null, isPartialLoad);
    }

    void LoadTable(DataTable dt, MgFeatureQueryOptions options, DataRow oldRow)
    {
      LoadTable(dt, options, oldRow, false);
    }

    /// <summary>
    /// Maps every record the query returns onto rows of dt. With oldRow set, the first record
    /// overwrites that row in place and any further records become new rows. Each row is then
    /// accepted, so loaded values carry the Unchanged state and the Save methods, which skip
    /// unchanged rows, do not treat them as pending edits.
    /// </summary>
    void LoadTable(DataTable dt, 
                    MgFeatureQueryOptions options, 
                    DataRow oldRow,
                    bool isPartialLoad)
    {

      MgClassDefinition classDef = GetClassDefinition(dt.TableName);

      MgPropertyDefinitionCollection propDefCol = classDef.GetProperties();

      Platform.AcMapFeatureService feaSvc = Platform.AcMapServiceFactory.GetService(
            MgServiceType.FeatureService) as Platform.AcMapFeatureService;

      MgFeatureReader fr = feaSvc.SelectFeatures(_featureSourceId, 
                                                      dt.TableName, 
                                                      options);

      try
      {
        // Tables with a FullyLoaded column record for each row whether all properties were read:
        // false after a partial load, true otherwise.
        bool isFullyLoadedField = dt.Columns.IndexOf(OBJECT_FULL_LOADED) != -1;
        // For a partial load of new rows, the reader's own class definition lists only the
        // selected properties, so the loop below writes just those columns instead of every
        // property in the schema.
        if (isPartialLoad == true && options != null && oldRow == null)
        {
            classDef = fr.GetClassDefinition();
            propDefCol = classDef.GetProperties();
        }

      // The first record reuses oldRow when one is given; row is reset to null after each record,
      // so later records get a fresh row.
      DataRow row = oldRow;

      while (fr.ReadNext())
      {
        if (row == null)
        {
          row = dt.NewRow();
        }
        if (isFullyLoadedField == true)
            row[OBJECT_FULL_LOADED] = !isPartialLoad;

        foreach (MgPropertyDefinition pd in propDefCol)
        {
          // A null geometry clears all three coordinate columns, because geometry is stored as
          // separate X, Y and Z columns rather than in a column named after the property.
          if (fr.IsNull(pd.Name))
          {
            if (pd.GetPropertyType() == MgFeaturePropertyType.GeometricProperty)
            {
              row["X"] = DBNull.Value;
              row["Y"] = DBNull.Value;
              row["Z"] = DBNull.Value;
            }
            else
            {
              row[pd.Name] = DBNull.Value;
            }
          }
          else
          {
            // Geometry arrives as AGF bytes and is parsed; only a point is mapped, so other
            // geometry types leave X, Y and Z as they were.
            if (pd.GetPropertyType() == MgFeaturePropertyType.GeometricProperty)
            {
              MgByteReader br = fr.GetGeometry(pd.Name);
              MgAgfReaderWriter agfRead = new MgAgfReaderWriter();
              MgGeometry geom = agfRead.Read(br);
              MgPoint pt = geom as MgPoint;
              if (pt != null)
              {
                MgCoordinate coord = pt.Coordinate;
                int dims = coord.GetDimension();

                row["X"] = coord.GetX();
                row["Y"] = coord.GetY();
                // Z is written only when the coordinate carries a Z dimension; for a 2D point Z
                // keeps its prior value, which in a new row is the column default.
                if ((dims & MgCoordinateDimension.XYZ) != 0)
                {
                  row["Z"] = coord.GetZ();
                }
              }
            }
            else
            {
              MgDataPropertyDefinition dataProp = (MgDataPropertyDefinition)pd;

              switch (dataProp.DataType)
              {
                case MgPropertyType.String:
                  {
                    row[pd.Name] = fr.GetString(pd.Name);
                  }
                  break;
                case MgPropertyType.Double:
                  {
                    row[pd.Name] = fr.GetDouble(pd.Name);
                  }
                  break;
                case MgPropertyType.Int64:
                  {
                    row[pd.Name] = fr.GetInt64(pd.Name);
                  }
                  break;
                case MgPropertyType.Int32:
                  {
                    row[pd.Name] = fr.GetInt32(pd.Name);
                  }
                  break;
                case MgPropertyType.Int16:
                  {
                    row[pd.Name] = fr.GetInt16(pd.Name);
                  }
                  break;
                case MgPropertyType.Single:
                  {
                    row[pd.Name] = fr.GetSingle(pd.Name);
                  }
                  break;
                case MgPropertyType.Boolean:
                  {
                    row[pd.Name] = fr.GetBoolean(pd.Name);
                  }
                  break;
                case MgPropertyType.Byte:
                  {
                    row[pd.Name] = fr.GetByte(pd.Name);
                  }
                  break;
                case MgPropertyType.DateTime:
                  {
					MgDateTime myDate = fr.GetDateTime(pd.Name);
					DateTime dtTime;
					// Separates a full date-time, a date only (time at midnight) and a time only.
					// A time-only value such as 14:30:05 lands on the date of DateTime.MinValue
					// plus 14 hours, 30 minutes and 5 seconds. Fractional seconds are not carried
					// over.
					if (myDate.IsDateTime())
					{
					 dtTime = new DateTime(
                        myDate.Year,
                        myDate.Month,
                        myDate.Day,
                        myDate.Hour,
                        myDate.Minute,
                        myDate.Second);
					}
					else if (myDate.IsDate())
					{
						dtTime = new DateTime(
                            myDate.Year,
                            myDate.Month,
                            myDate.Day);
					}
					else
					{
						DateTime dTime = DateTime.MinValue;
						dtTime = new DateTime(dTime.Year, dTime.Month, dTime.Day);
						dtTime = dtTime.AddHours(myDate.Hour);
						dtTime = dtTime.AddMinutes(myDate.Minute);
						dtTime = dtTime.AddSeconds(myDate.Second);
					}
					row[pd.Name] = dtTime;
                  }
                  break;
                default:
                  {
                    //
                    // not a supported column type
                    //
                  }
                  break;
              }

            }
          }
        }
        //
        // by compare with previous row to disable adding same row
        // one more time for direct update mode
        //
        if (!row.Equals(oldRow))
        {
            dt.Rows.Add(row);
        }
        row.AcceptChanges();
        row = null;
      }
      }
      finally
      {
        // Closing in finally releases the reader even when mapping a record throws.
        fr.Close();
      }
    }

    #endregion
    #region public data access APIs

    /// <summary>
    /// Returns the ObjectId of each feature in the given class that matches filter, requesting only
    /// that property. Ids are read as 32-bit integers and widened to long, and an empty list means
    /// nothing matched.
    /// </summary>
    public List<long> GetPoints(string filter, string pointClassName)
    {
        Platform.AcMapFeatureService feaSvc = Platform.AcMapServiceFactory.GetService(
                MgServiceType.FeatureService) as Platform.AcMapFeatureService;
        MgFeatureQueryOptions options = new MgFeatureQueryOptions();
        options.SetFilter(filter);
        options.AddFeatureProperty(OBJECT_ID_COL_NAME);

        List<long> idList = new List<long>();

        MgFeatureReader fr = feaSvc.SelectFeatures(_featureSourceId, 
                                                      pointClassName, 
                                                      options);

        while (fr.ReadNext())
        {
            idList.Add(fr.GetInt32(OBJECT_ID_COL_NAME));
        }

        fr.Close();

        return idList;
    }

    public void LoadAllData(SurveyDB surveyDb)
    {
      // Point tables get a partial load of just the id and geometry, so their rows are marked not
      // fully loaded; every other table is loaded with all properties and no filter.
      foreach (DataTable dt in surveyDb.Tables)
      {
        if (dt is SurveyDB.SurveyPointDataTable)
        {
          MgFeatureQueryOptions options = new MgFeatureQueryOptions();
          options.AddFeatureProperty(SurveyEngine.OBJECT_ID_COL_NAME);
          options.AddFeatureProperty("Geometry");

          LoadTable(dt, options, true);

        }
        else
        {
            LoadTable(dt);
        }
      }
    }

    public void RefreshTable(DataTable dt, long objId)
    {
      // The same filter text serves both the local Select and the feature query; for objId 42 it
      // reads "ObjectId=42".
      string filter = string.Format(OBJECT_ID_COL_NAME + "={0:d}", objId);

      DataRow[] drs = dt.Select(filter);
      // Refreshes only when exactly one local row has this id; with no match or several matches
      // nothing is read.
      if (drs.GetLength(0) != 1)
        return;

      MgFeatureQueryOptions options = new MgFeatureQueryOptions();
      options.SetFilter(filter);

      LoadTable(dt, options, drs[0]);
    }

    /// <summary>
    /// Rereads the feature whose id is in row and writes it back into that same row, without
    /// checking how many local rows share the id.
    /// </summary>
    public void RefreshTable(DataRow row)
    {
      string filter = string.Format(OBJECT_ID_COL_NAME + "={0:d}", row[OBJECT_ID_COL_NAME]);

      MgFeatureQueryOptions options = new MgFeatureQueryOptions();
      options.SetFilter(filter);

      LoadTable(row.Table, options, row);
    }

    /// <summary>
    /// Appends every matching feature as a new row with all properties; unlike RefreshTable, it
    /// does not look for an existing local row with the same id.
    /// </summary>
    public void LoadObject(DataTable dt, long objId)
    {
      string filter = string.Format(OBJECT_ID_COL_NAME + "={0:d}", objId);

      MgFeatureQueryOptions options = new MgFeatureQueryOptions();
      options.SetFilter(filter);

      LoadTable(dt, options);
    }
    
    #endregion
  }

  /// <summary>
  /// Typed wrapper over CollectionBase: each method forwards to the base List, and the indexer
  /// casts back to SurveyUnits. Through the base validation, adding null throws
  /// ArgumentNullException, and removing an absent item throws ArgumentException.
  /// </summary>
  public class SurveyUnitsCollection : CollectionBase
  {
    //
    // construction/destruction region
    //
    public SurveyUnitsCollection()
    { }

    //
    // methods region
    //
    public int Add(SurveyUnits item)
    {
      return List.Add(item);
    }

    public void Insert(int index, SurveyUnits item)
    {
      List.Insert(index, item);
    }

    public void Remove(SurveyUnits item)
    {
      List.Remove(item);
    }

    public bool Contains(SurveyUnits item)
    {
      return List.Contains(item);
    }

    public int IndexOf(SurveyUnits item)
    {
      return List.IndexOf(item);
    }

    public void CopyTo(SurveyUnits[] array, int index)
    {
      List.CopyTo(array, index);
    }

    //
    // property region
    //
    public SurveyUnits this[int index]
    {
      get { return (SurveyUnits)List[index]; }
      set { List[index] = value; }
    }

  }

  /// <summary>
  /// Same CollectionBase pattern for SurveyApplication items; Add returns the new index, and
  /// Contains, IndexOf and Remove match items with Equals.
  /// </summary>
  public class SurveyApplicationCollection : CollectionBase
  {
    //
    // construction/destruction region
    //    
    public SurveyApplicationCollection()
    { } 
    
    //
    // methods region
    //
    public int Add(SurveyApplication item)
    {
      return List.Add(item);
    }

    public void Insert(int index, SurveyApplication item)
    {
      List.Insert(index, item);
    }

    public void Remove(SurveyApplication item)
    {
      List.Remove(item);
    }

    public bool Contains(SurveyApplication item)
    {
      return List.Contains(item);
    }

    public int IndexOf(SurveyApplication item)
    {
      return List.IndexOf(item);
    }

    public void CopyTo(SurveyApplication[] array, int index)
    {
      List.CopyTo(array, index);
    }
  
    //
    // property region
    //
    public SurveyApplication this[int index]
    {
      get{ return (SurveyApplication)List[index]; }
      set{ List[index] = value; }
    }
 
  }

}
