using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Data;

namespace Autodesk.Gis.Map.Survey
{
    /// <summary>
    /// This class allows manupulate surveys that are stored in a current project.
    /// </summary>
    public class Survey
    {
        //ŗöŗö ATTRIBUTES ŗöŗö///////////////////////////////////////////////////////////////////////////////

        /// <summary>
        /// This is a public property. Holds the class of survey. Possible values are Engineering and 
        /// Cadastral.
        /// </summary>
        public string Class
        {
            get { return _surveyRow.Class; }
            set { _surveyRow.Class = value; }
        }

        /// <summary>
        /// This is a public property. Specifies whether the sea level correction is applied.
        /// </summary>
        public bool ApplySeaLevelCorrection
        {
            get { return _surveyRow.ApplySeaLevelCorrection; }
            set { _surveyRow.ApplySeaLevelCorrection = value; }
        }

        /// <summary>
        /// This is a public property. Specifies whether the atmospheric correction is applied.
        /// </summary>
        public bool ApplyAtmosphericCorrection
        {
            get { return _surveyRow.ApplyAtmosphericCorrection; }
            set { _surveyRow.ApplyAtmosphericCorrection = value; }
        }

        /// <summary>
        /// A public parameter which specifies the name of the community title scheme to which 
        /// this survey belongs.
        /// </summary>
        public string CommunityTitleSchemeName
        {
            get { return _surveyRow.CommunityTitleSchemeName; }
            set { _surveyRow.CommunityTitleSchemeName = value; }
        }

        /// <summary>
        /// A public parameter which specifies the number of the community title scheme to which 
        /// this survey belongs.
        /// </summary> 
        public int CommunityTitleSchemeNo
        {
            get { return _surveyRow.CommunityTitleSchemeNo; }
            set { _surveyRow.CommunityTitleSchemeNo = value; }
        }

        /// <summary>
        /// This is a public property. Holds the combined factor of the survey.
        /// </summary>
        public double CombinedFactor
        {
            get { return _surveyRow.CombinedFactor; }
            set { _surveyRow.CombinedFactor = value; }
        }

        /// <summary>
        /// This is a public property. Holds the county where points of this survey are located.
        /// </summary>
        public string County
        {
            get { return _surveyRow.County; }
            set { _surveyRow.County = value; }
        }

        /// <summary>
        /// This is a public property. Holds the date and time of this survey.
        /// </summary>
        public System.DateTime DateTime
        {
            get { return _surveyRow.DateTime; }
            set { _surveyRow.DateTime = value; }
        }

        /// <summary>
        /// This is a public property. Holds the description of this survey.
        /// </summary>
        public string Description
        {
            get { return _surveyRow.Description; }
            set { _surveyRow.Description = value; }
        }

        /// <summary>
        /// This is a public property. Holds the status of this survey.
        /// </summary>
        public string DocumentStatus
        {
            get { return _surveyRow.DocumentStatus; }
            set { _surveyRow.DocumentStatus = value; }
        }

        /// <summary>
        /// This is a read only property that retrieves an array of the survey points that belong 
        /// to this survey.
        /// </summary> 
        public SurveyPointCollection Points
        {
            // A point can sit in more than one group, so points are de-duplicated by ObjectId and
            // each is kept at its first occurrence. If the survey has no groups, the collection is
            // empty.
            get
            {
                SurveyPointCollection points = new SurveyPointCollection();
                SurveyPointGroupCollection pntGrps = PointGroups;
                Hashtable htPnts = new Hashtable();
                foreach (SurveyPointGroup pntGrp in pntGrps)
                {
                    SurveyPointCollection inPnts = pntGrp.Points;
                    foreach (SurveyPoint pnt in inPnts)
                    {
                        long objId = pnt.ObjectId;
                        if (!htPnts.ContainsKey(objId))
                        {
                            htPnts.Add(objId, null);
                            points.Add(pnt);
                        }
                    }
                }
                return points;
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an array of the survey points that belong 
        /// to the classified groups of this survey.
        /// </summary>
        public SurveyPointCollection ClassifiedPoints
        {
            // Same de-duplication as Points, but only over named groups. A point found only in the
            // unclassified group is left out.
            get
            {
                SurveyPointCollection points = new SurveyPointCollection();
                SurveyPointGroupCollection pntGrps = ClassifiedPointGroups;
                Hashtable htPnts = new Hashtable();
                foreach (SurveyPointGroup pntGrp in pntGrps)
                {
                    SurveyPointCollection inPnts = pntGrp.Points;
                    foreach (SurveyPoint pnt in inPnts)
                    {
                        long objId = pnt.ObjectId;
                        if (!htPnts.ContainsKey(objId))
                        {
                            htPnts.Add(objId, null);
                            points.Add(pnt);
                        }
                    }
                }
                return points;
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an #Autodesk.Gis.Map.Survey.SurveyPointGroup
        /// that represents a group that have unclassified points. If such group doesn't exists it will
        /// create a new one.
        /// </summary>
        public SurveyPointGroup UnclassifiedPointGroup
        {
            // This getter has side effects. If no unnamed group exists, it creates one, attaches
            // it to this survey and saves it. If several unnamed groups match, only the first is
            // returned.
            get
            {
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the point group by "SurveyId=SurveyId AND Name=''".
                DataTable pointGroups = DS.PointGroup;
                // IsNull(name, '') treats a null group name the same as an empty one, so both
                // count as the unclassified group.
                string filterExp = String.Format("{0}={1:d} AND IsNull({2}, '')=''", SurveyDataAccess.SURVEY_ID_COL_NAME,
                    _surveyRow.ObjectId, SurveyDataAccess.OBJECT_NAME_COL_NAME);
                DataRow[] pointGroupRows = pointGroups.Select(filterExp);
                if (pointGroupRows == null || pointGroupRows.Length == 0)
                {
                    // The point group with group name='' doesn't exsit. Need to create it.
                    SurveyPointGroup pointGroup = new SurveyPointGroup(DS.PointGroup.NewPointGroupRow());
                    // The row is added to the PointGroup table before the ids are assigned and it
                    // is saved. This lets the next read find it through Select instead of creating
                    // a second unclassified group.
                    DS.PointGroup.Rows.Add(pointGroup.Data);
                    AssignNewPointGroup(pointGroup);
                    pointGroup.Save();
                    return pointGroup;
                }
                // A fresh wrapper is returned on every read, so two reads give distinct objects
                // over the same row.
                return new SurveyPointGroup((SurveyDB.PointGroupRow)pointGroupRows[0]);
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an array of the survey classified (the names 
        /// of all the groups are not empty).
        /// </summary>
        public SurveyPointGroupCollection ClassifiedPointGroups
        {
            get
            {
                // Retrieve classified point groups.
                SurveyPointGroupCollection pointGroups = new SurveyPointGroupCollection();
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the point group by "SurveyId=SurveyId AND Name<>''".
                DataTable pointGroupTable = DS.PointGroup;
                // This filter is the complement of the one in UnclassifiedPointGroup, so together
                // the two split PointGroups into named and unnamed groups.
                string filterExp = String.Format("{0}={1:d} AND IsNull({2}, '')<>''",
                    SurveyDataAccess.SURVEY_ID_COL_NAME, _surveyRow.ObjectId, SurveyDataAccess.OBJECT_NAME_COL_NAME);
                DataRow[] pointGroupRows = pointGroupTable.Select(filterExp);
                foreach (DataRow row in pointGroupRows)
                {
                    pointGroups.Add(new SurveyPointGroup((SurveyDB.PointGroupRow)row));
                }
                return pointGroups;
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an array of the survey groups.
        /// </summary>
        public SurveyPointGroupCollection PointGroups
        {
            get
            {
                SurveyPointGroupCollection pointGroups = new SurveyPointGroupCollection();
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the point groups by SurveyId.
                DataTable pointGroupTable = DS.PointGroup;
                // {1:d} writes the long id as a plain integer, e.g. 42 gives "SurveyId=42".
                string filterExp = String.Format("{0}={1:d}", SurveyDataAccess.SURVEY_ID_COL_NAME, 
                    _surveyRow.ObjectId);
                DataRow[] pointGroupRows = pointGroupTable.Select(filterExp);
                foreach (DataRow row in pointGroupRows)
                {
                    pointGroups.Add(new SurveyPointGroup((SurveyDB.PointGroupRow)row));
                }
                return pointGroups;
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an #Autodesk.Gis.Map.Survey.SurveyUnits that belong 
        /// to this survey. In case when no unit object was added to the current survey, the property
        /// will return null in order to save space in the survey database.
        /// </summary>
        public SurveyUnits Units
        {
            // This returns null when no Units row exists for this survey. If more than one row
            // matches, only the first is used.
            get
            {
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the unit row by SurveyId
                DataTable unitTable = DS.Units;
                string filterExp = String.Format(SurveyDataAccess.SURVEY_ID_COL_NAME + "={0:d}", _surveyRow.ObjectId);
                DataRow[] unitRows = unitTable.Select(filterExp);
                if (unitRows == null || unitRows.Length == 0)
                {
                    return null;
                }
                else
                {
                    return new SurveyUnits((SurveyDB.UnitsRow)unitRows[0]);
                }
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an #Autodesk.Gis.Map.Survey.SurveyCoordinateSystem 
        /// that belong to this survey. In case when no coordinate system object was added to the current survey, the property
        /// will return null in order to save space in the survey database.
        /// </summary>
        public SurveyCoordinateSystem CoordinateSystem
        {
            // This returns null when no row exists and uses only the first row when several match.
            // The same holds for the GPS and instrument details below.
            get
            {
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the coordinate system by SurveyId from the DataSet.
                DataTable coordSysTable = DS.CoordinateSystem;
                string filterExp = String.Format(SurveyDataAccess.SURVEY_ID_COL_NAME + "={0:d}", _surveyRow.ObjectId);
                DataRow[] coordSysRows = coordSysTable.Select(filterExp);
                if (coordSysRows == null || coordSysRows.Length == 0)
                {
                    return null;
                }
                else
                {
                    return new SurveyCoordinateSystem((SurveyDB.CoordinateSystemRow)coordSysRows[0]);
                }
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an #Autodesk.Gis.Map.Survey.SurveyGPSAntennaDetails 
        /// that belong to this survey. In case when no GPS antenna details object was added to the current survey, the property
        /// will return null in order to save space in the survey database.
        /// </summary>
        public SurveyGPSAntennaDetails GPSAntennaDetails
        {
            get
            {
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the GPS antenna details by SurveyId from the DataSet.
                DataTable gpsAntDetTable = DS.GPSAntennaDetails;
                string filterExp = String.Format(SurveyDataAccess.SURVEY_ID_COL_NAME + "={0:d}", _surveyRow.ObjectId);
                DataRow[] gpsAntDetRows = gpsAntDetTable.Select(filterExp);
                if (gpsAntDetRows == null || gpsAntDetRows.Length == 0)
                {
                    return null;
                }
                else
                {
                    return new SurveyGPSAntennaDetails((SurveyDB.GPSAntennaDetailsRow)gpsAntDetRows[0]);
                }
            }
        }
        /// <summary>
        /// This is a read only property that retrieves an #Autodesk.Gis.Map.Survey.SurveyGPSReceiverDetails 
        /// that belong to this survey. In case when no GPS receiver details object was added to the current survey, the property
        /// will return null in order to save space in the survey database.
        /// </summary>
        public SurveyGPSReceiverDetails GPSReceiverDetails
        {
            get
            {
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the GPS receiver details by SurveyId from the DataSet.
                DataTable gpsRecDetTable = DS.GPSReceiverDetails;
                string filterExp = String.Format(SurveyDataAccess.SURVEY_ID_COL_NAME + "={0:d}", _surveyRow.ObjectId);
                DataRow[] gpsRecDetRows = gpsRecDetTable.Select(filterExp);
                if (gpsRecDetRows == null || gpsRecDetRows.Length == 0)
                {
                    return null;
                }
                else
                {
                    return new SurveyGPSReceiverDetails((SurveyDB.GPSReceiverDetailsRow)gpsRecDetRows[0]);
                }
            }
        }
        /// <summary>
        /// This is a read only property that retrieves an #Autodesk.Gis.Map.Survey.SurveyInstrumentDetails 
        /// that belong to this survey. In case when no instrument details object was added to the current survey, the property
        /// will return null in order to save space in the survey database.
        /// </summary>
        public SurveyInstrumentDetails InstrumentDetails
        {
            get
            {
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the instrument details by SurveyId from the DataSet.
                DataTable instDetTable = DS.InstrumentDetails;
                string filterExp = String.Format(SurveyDataAccess.SURVEY_ID_COL_NAME + "={0:d}", _surveyRow.ObjectId);
                DataRow[] instDetRows = instDetTable.Select(filterExp);
                if (instDetRows == null || instDetRows.Length == 0)
                {
                    return null;
                }
                else
                {
                    return new SurveyInstrumentDetails((SurveyDB.InstrumentDetailsRow)instDetRows[0]);
                }
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an array of field notes that were added to this
        /// survey.
        /// </summary>
        public SurveyFieldNoteCollection FieldNotes
        {
            // The collection is empty, not null, when the survey has no field notes.
            get
            {
                SurveyFieldNoteCollection fieldNotes = new SurveyFieldNoteCollection();
                SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
                // Retrieve the field notes by SurveyId from the DataSet.
                DataTable fieldTable = DS.FieldNote;
                string filterExp = String.Format(SurveyDataAccess.SURVEY_ID_COL_NAME + "={0:d}", _surveyRow.ObjectId);
                DataRow[] fieldRows = fieldTable.Select(filterExp);
                foreach (DataRow row in fieldRows)
                {
                    fieldNotes.Add(new SurveyFieldNote((SurveyDB.FieldNoteRow)row));
                }
                return fieldNotes;
            }
        }

        /// <summary>
        /// This is a read only property that retrieves an number of the survey points that are owned by
        /// the current survey.
        /// </summary>
        public long NumberOfPoints
        {
            // This counts distinct point ids across all groups. It gives the same number as
            // Points.Count without building the point wrappers.
            get
            {
                long ptCount = 0;
                SurveyPointGroupCollection pntGrps = PointGroups;
                Hashtable htPntIds = new Hashtable();
                foreach (SurveyPointGroup pntGrp in pntGrps)
                {
                    SurveyPointCollection pnts = pntGrp.Points;
                    foreach (SurveyPoint pnt in pnts)
                    {
                        long objId = pnt.ObjectId;
                        if (!htPntIds.ContainsKey(objId))
                        {
                            htPntIds.Add(objId, null);
                            ptCount++;
                        }
                    }
                }
                return ptCount;
            }
        }

        /// <summary>
        /// Specifies the sea level correction factor of the survey.
        /// </summary>
        public double SeaLevelCorrectionFactor
        {
            get { return _surveyRow.SeaLevelCorrectionFactor; }
            set { _surveyRow.SeaLevelCorrectionFactor = value; }
        }

        /// <summary>
        /// This is a public propery. Holds the scale of the survey.
        /// </summary> 
        public double ScaleFactor
        {
            get { return _surveyRow.ScaleFactor; }
            set { _surveyRow.ScaleFactor = value; }
        }

        /// <summary>
        /// This is a public property. Holds the purpose of the survey.
        /// </summary>
        public string Purpose
        {
            get { return _surveyRow.Purpose; }
            set { _surveyRow.Purpose = value; }
        }
        /// <summary>
        /// This is a public propery. Holds the #Autodesk.Gis.Map.Survey.SurveyProject object ID that belong
        /// to current survey.
        /// </summary> 
        public long ProjectId
        {
            get { return _surveyRow.ProjectId; }
            set { _surveyRow.ProjectId = value; }
        }

        /// <summary>
        /// This is a public property. Holds the atmospheric pressure value.
        /// </summary>
        public double Pressure
        {
            get { return _surveyRow.Pressure; }
            set { _surveyRow.Pressure = value; }
        }

        /// <summary>
        /// This is a public property. Holds the name of the survey.
        /// </summary>
        public string Name
        {
            get { return _surveyRow.Name; }
            set { _surveyRow.Name = value; }
        }

        /// <summary>
        /// This is a public property. Holds the organization or the person requesting the survey.
        /// </summary>
        public string Jurisdiction
        {
            get { return _surveyRow.Jurisdiction; }
            set { _surveyRow.Jurisdiction = value; }
        }

        /// <summary>
        /// This is a public property. Holds the horizontal accuracy of the survey.
        /// </summary>
        public string HorizontalAccuracy
        {
            get { return _surveyRow.HorizontalAccuracy; }
            set { _surveyRow.HorizontalAccuracy = value; }
        }

        /// <summary>
        /// This is a public property. Holds the head of power of the survey.
        /// </summary>
        public string HeadOfPower
        {
            get { return _surveyRow.HeadOfPower; }
            set { _surveyRow.HeadOfPower = value; }
        }

        /// <summary>
        /// This is a public property. Holds the end time of the survey.
        /// </summary>
        public System.DateTime EndTime
        {
            get { return _surveyRow.EndTime; }
            set { _surveyRow.EndTime = value; }
        }

        /// <summary>
        /// This is a public property. Holds the object ID of the current survey.
        /// </summary>
        public long ObjectId
        {
            get { return _surveyRow.ObjectId; }
            internal set { _surveyRow.ObjectId = value; }
        }

        /// <summary>
        /// This is private property that is designed to store an extended description of the survey.
        /// It is possible to store value of type: DataSet, Hashtable, ArrayList, DateTime, String,
        /// Int64, Int32, Double, Single and Boolean.
        /// </summary>
        private object ExtendedProperties
        {
            // The object is stored in a single column, so only one extended value exists per
            // survey.
            get { return _surveyRow.ExtendedProperties; }
            set
            {
                // Shouldn't be changed Unchanged status because situation when client set extended property
                // to the new object should be handled correctly. Client could would like to avoid
                // post save actions.
                DataRowState rowState = this._surveyRow.RowState;
                _surveyRow.ExtendedProperties = value;
                if (rowState == DataRowState.Unchanged)
                {
                    _surveyRow.AcceptChanges();
                }
            }
        }

        /// <summary>
        ///  This is a public property. Holds the description of the vertical accuracy.
        /// </summary>
        public string VerticalAccuracy
        {
            get { return _surveyRow.VerticalAccuracy; }
            set { _surveyRow.VerticalAccuracy = value; }
        }

        /// <summary>
        /// This is a public proerty. Holds the type of the survey.
        /// </summary>
        public string Type
        {
            get { return _surveyRow.Type; }
            set { _surveyRow.Type = value; }
        }

        /// <summary>
        /// This is a public property. Holds the temperature value.
        /// </summary>
        public double Temperature
        {
            get { return _surveyRow.Temperature; }
            set { _surveyRow.Temperature = value; }
        }

        /// <summary>
        /// This is a public property. Holds the registration of the surveyor firm.
        /// </summary>
        public string SuveyorFirm
        {
            get { return _surveyRow.SuveyorFirm; }
            set { _surveyRow.SuveyorFirm = value; }
        }

        /// <summary>
        /// This is a public property. Holds the registration of the surveyor.
        /// </summary>
        public string SurveyorRegistration
        {
            get { return _surveyRow.SurveyorRegistration; }
            set { _surveyRow.SurveyorRegistration = value; }
        }

        /// <summary>
        /// This is a public property. Holds the reference of the surveyor.
        /// </summary>
        public string SurveyorReference
        {
            get { return _surveyRow.SurveyorReference; }
            set { _surveyRow.SurveyorReference = value; }
        }

        /// <summary>
        /// This is a public property. Holds the name of the surveyor.
        /// </summary>
        public string Surveyor
        {
            get { return _surveyRow.Surveyor; }
            set { _surveyRow.Surveyor = value; }
        }

        /// <summary>
        /// This is a public property. Holds the status of the survey.
        /// </summary>
        public string SurveyStatus
        {
            get { return _surveyRow.SurveyStatus; }
            set { _surveyRow.SurveyStatus = value; }
        }
 
        /// <summary>
        /// This is a public property. Holds the purpose of the survey.
        /// </summary>
        public string SurveyPurpose
        {
            get { return _surveyRow.SurveyPurpose; }
            set { _surveyRow.SurveyPurpose = value; }
        }

        /// <summary>
        /// This is a public property. Holds the format of the survey.
        /// </summary>
        public string SurveyFormat
        {
            get { return _surveyRow.SurveyFormat; }
            set { _surveyRow.SurveyFormat = value; }
        }

        /// <summary>
        /// This is a public property. Holds the date of the survey was submitted.
        /// </summary>
        public System.DateTime SubmissionDate
        {
            get { return _surveyRow.SubmissionDate; }
            set { _surveyRow.SubmissionDate = value; }
        }

        /// <summary>
        /// This is a public property. Holds the state of the survey.
        /// </summary>
        public string State
        {
            get { return _surveyRow.State; }
            set { _surveyRow.State = value; }
        }

        /// <summary>
        /// This is a public property. Holds the start time of the survey.
        /// </summary>
        public System.DateTime StartTime
        {
            get { return _surveyRow.StartTime; }
            set { _surveyRow.StartTime = value; }
        }

        /// <summary>
        /// Keys are point ids and values are always null. Assigning through the indexer overwrites
        /// duplicates instead of throwing as Add would.
        /// </summary>
        internal Hashtable PointsIds
        {
            get
            {
                SurveyPointGroupCollection pntGrps = PointGroups;
                Hashtable htPnts = new Hashtable();
                foreach (SurveyPointGroup pntGrp in pntGrps)
                {
                    SurveyPointCollection pnts = pntGrp.Points;
                    foreach (SurveyPoint pnt in pnts)
                    {
                        htPnts[pnt.ObjectId] = null;
                    }
                }
                return htPnts;
            }
        }

        /// <summary>
        /// Points found only in the unclassified group are absent from this set.
        /// </summary>
        internal Hashtable ClassifiedPointIds
        {
            get
            {
                Hashtable htPnts = new Hashtable();
                SurveyPointGroupCollection pntGrps = ClassifiedPointGroups;
                foreach (SurveyPointGroup pntGrp in pntGrps)
                {
                    SurveyPointCollection pnts = pntGrp.Points;
                    foreach (SurveyPoint pnt in pnts)
                    {
                        htPnts[pnt.ObjectId] = null;
                    }
                }
                return htPnts;
            }
        }
        //ŗöŗö END ATTRIBUTES ŗöŗö/////////////////////////////////////Ņ///////////////////////////////////////

        //ŗöŗö MEMEBERS ŗöŗö/////////////////////////////////////////////////////////////////////////////////

        /// <summary>
        /// This is a public member. Does survey have a row in the data set.
        /// </summary>
        /// <returns>
        /// True if row was deleted.
        /// </returns>  
        public bool IsDeleted()
        {
            // This reports only the Deleted state. A detached row or one never added to a table
            // returns false.
            return (_surveyRow.RowState == DataRowState.Deleted);
        }

        /// <summary>
        /// This is a public member.
        /// </summary>   
        /// <param name="survey">
        /// The survey.
        /// </param>
        /// <returns>
        /// True if iterative object has the same object ID.
        /// </returns>   
        public bool Equals(Survey survey)
        {
            // Two wrappers are equal when they wrap the same DataRow instance, not when their
            // fields match.
            return _surveyRow.Equals(survey._surveyRow);
        }

        /// <summary>
        /// This public member resets the specified attribute.
        /// </summary>   
        /// <param name="name">Name of the prperty to reset</param>
        public void SetNull(string name)
        {
            // The name must be a column of the Survey table. The DataRow indexer throws for an
            // unknown column, and the assignment fails if that column disallows nulls.
            _surveyRow[name] = DBNull.Value;
        }

        /// <summary>
        /// This public member check Key Value
        /// </summary> 
        /// <param name="name">
        /// Name
        /// </param>
        /// <exception cref="System.Exception">Throw an exception if name is not valid.</exception>
        public void CheckKeyValue(string name)
        {
            // Null and empty names are rejected before any lookup.
            if (name == null || name.Length == 0)
            {
                throw new System.Exception(string.Format(Resources.LocalizedStrings.GetString("ExcValueIsEmpty"), "Name"));
            }

            SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
            // We need to accure it everytime because other surveys could be added to the dataset from below.
            string filterExp = SurveyDataAccess.OBJECT_NAME_COL_NAME + "='" + name.Replace("'", "''") + "' AND "
                + SurveyDataAccess.PROJECT_ID_COL_NAME + "=" + ProjectId.ToString();
            DataRow[] rows = DS.Survey.Select(filterExp);

            // This survey's own row matches when its name is unchanged, so only a different survey
            // with that name raises the exception.
            foreach (DataRow row in rows)
            {
                Survey tmpSrv = new Survey((SurveyDB.SurveyRow)row);
                if (!this.Equals(tmpSrv))
                {
                    throw new System.Exception(string.Format(Resources.LocalizedStrings.GetString("ExcNameExist"), name));
                }
            }
        }

        /// <summary>
        /// This is a public member that adds the specified  point ID to the unclassified point group of the survey.
        /// This method is similar to the <see cref="Autodesk.Gis.Map.Survey.SurveyPoint.AddPoint(long)"/>
        /// With the point of use here are the fact that a new survey point object is not created 
        /// in the current survey as well as the units and coordinate system object aren't created. 
        /// This method is more simple because a client has to deal with only one object - survey. 
        /// </summary>   
        /// <param name="objectId">
        /// The point ID to add to the survey.
        /// </param>   
        /// <exception cref="System.Exception">Throw an exception if group is not 
        /// in read and write state or </exception> 
        public void AddReferenceToPoint(long objectId)
        {
            // Add the point to the corresponding group.
            SurveyPointGroup group = UnclassifiedPointGroup;
            if (group != null)
            {
                // The group comes from UnclassifiedPointGroup, which creates and saves the group
                // first if it is missing.
                group.AddReferenceToPoints(new long[] { objectId }, true);
            }
        }

        /// <summary>
        /// This is a public member that adds the specified array of point IDs to the unclassified point group 
        /// of the survey. This method is similar to the #Autodesk.Gis.Map.Survey.SurveyPoint.AddPoint 
        /// (long)SurveyPoint.AddPoints(long[])
        /// With the point of use here are the fact that a new survey point object is not created 
        /// in the current survey as well as the units and coordinate system object aren't created. 
        /// This method is more simple because a client has to deal with only one object - survey. 
        /// </summary>
        /// <param name="objectIds">
        /// Array of point IDs to add to the survey.
        /// </param>
        /// <exception cref="System.Exception">Throw an exception if group is not 
        /// in read and write state.</exception> 
        public void AddReferenceToPoints(long[] objectIds)
        {
            // Add the point to the corresponding group.
            SurveyPointGroup group = UnclassifiedPointGroup;
            if (group != null)
            {
                group.AddReferenceToPoints(objectIds, true);
            }
        }

        /// <summary>
        /// This is a public member that removes the specified  point ID from all survey groups.
        /// </summary>   
        /// <param name="objectId">
        /// The point ID to remove from the group.
        /// </param>
        /// <exception cref="System.Exception">Throw an exception if group is not 
        /// in read and write state.</exception>
        public void RemovePoint(long objectId)
        {
            RemovePoints(new long[] { objectId });
        }

        /// <summary>
        /// This is a public member that removes the specified array of point IDs from all survey groups.
        /// </summary>
        /// <param name="objectIds">
        /// Array of point IDs to remove from all groups.
        /// </param>
        /// <exception cref="System.Exception">Throw an exception if group is not 
        /// in read and write state.</exception> 
        public void RemovePoints(long[] objectIds)
        {
            RemovePoints(objectIds, true);
        }

        /// <summary>
        /// This is a public member that removes the specified #Autodesk.Gis.Map.Survey.SurveyPoint
        /// from all survey groups.
        /// </summary>
        /// <param name="point"> point to remove</param>
        /// <exception cref="System.Exception">Throw an exception if group is not 
        /// in read and write state or when same point already exists.</exception> 
        public void RemovePoint(SurveyPoint point)
        {
            if (point != null)
                RemovePoints(new long[] { point.ObjectId });
        }
        
        /// <summary>
        /// Points are removed from every group without per-group unclassified handling. The ids are
        /// then pushed once into the project's unclassified group when updateUnclassified is true.
        /// </summary>
        internal void RemovePoints(long[] objectIds, bool updateUnclassified)
        {
            foreach (SurveyPointGroup group in this.PointGroups)
            {
                if (group != null)
                {
                    // Remove the points from the corresponding group.
                    group.RemovePoints(objectIds, false);
                }
            }
            if (updateUnclassified)
            {
                // Update "unclassified" points group.
                UpdateUnclassifiedGroupAfterDelete(objectIds);
            }
        }

        /// <summary>
        /// This is a public method that reomves all points from all groups.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception in case when points can not be
        /// deleted.</exception> 
        public void RemoveAllPoints()
        {
            RemoveAllPoints(true);
        }

        internal void RemoveAllPoints(bool updateUnclassified)
        {
            if (updateUnclassified)
            {
                Hashtable htPnts = PointsIds;
            }
            // Each group gets the updateUnclassified flag.
            foreach (SurveyPointGroup group in this.PointGroups)
            {
                if (group != null)
                {
                    // Remove all points from the corresponding group.
                    group.RemoveAllPoints(updateUnclassified);
                }
            }
            if (updateUnclassified && PointsIds.Count > 0)
            {
                long[] ids = new long[PointsIds.Count];
                PointsIds.Keys.CopyTo(ids, 0);
                UpdateUnclassifiedGroupAfterDelete(ids);
            }
        }

        /// <summary>
        /// The removed ids go to the project-level unclassified group, not to this survey's group.
        /// If no project row matches ProjectId, nothing happens.
        /// </summary>
        private void UpdateUnclassifiedGroupAfterDelete(long[] objectIds)
        {
            SurveyDB DS = (SurveyDB)this._surveyRow.Table.DataSet;
            // Retrieve the Project by object id from the DataSet.
            DataTable prjTable = DS.Project;
            string filterExp = String.Format("{0}={1:d}", SurveyDataAccess.OBJECT_ID_COL_NAME, _surveyRow.ProjectId);
            DataRow[] prjRows = prjTable.Select(filterExp);
            if (prjRows != null && prjRows.Length > 0)
            {
                SurveyProject prj = new SurveyProject((SurveyDB.ProjectRow)prjRows[0]);
                SurveyPointGroup group = prj.UnclassifiedPointGroup;
                if (group != null)
                {
                    group.AddReferenceToPoints(objectIds);
                }
            }
        }

        /// <summary>
        /// This is a public member method. Deletes all unclassified survey points.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if group is not 
        /// in read and write state.</exception>
        public void DeleteAllUnclassifiedPoints()
        {
            // Delete the points of the unclassified group.
            SurveyPointGroup group = UnclassifiedPointGroup;
            // Unlike RemovePoints, this deletes the points themselves through the group, not just
            // their references.
            if (group != null)
            {
                group.DeleteAllPoints();
            }
        }

        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyPointGroup row
        /// to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if units can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="pointGroup">
        /// Survey points group.
        /// </param>
        public void AssignNewPointGroup(SurveyPointGroup pointGroup)
        {
            // Only the project and survey ids are copied. The caller still adds the row to its
            // table and saves it.
            pointGroup.ProjectId = this.ProjectId;
            pointGroup.SurveyId = this.ObjectId;
        }

        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyPoint row
        /// to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if points can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="pnt">
        /// Survey point.
        /// </param>
        public void AssignNewPoint(SurveyPoint pnt)
        {
            pnt.ProjectId = this.ProjectId;
            pnt.SurveyId = this.ObjectId;
        }

        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyCoordinateSystem row
        /// to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if coordinates system can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="cs">
        /// Survey coordinate system.
        /// </param>
        public void AssignNewCoordinateSystem(SurveyCoordinateSystem cs)
        {
            cs.ProjectId = this.ProjectId;
            cs.SurveyId = this.ObjectId;
        }

        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyUnits row
        /// to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if units can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="units">
        /// Survey units
        /// </param>
        public void AssignNewUnits(SurveyUnits units)
        {
            units.ProjectId = this.ProjectId;
            units.SurveyId = this.ObjectId;
        }

        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyInstrumentDetails row
        /// to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if unstrument details can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="instDet">
        /// Survey instrument details
        /// </param>
        public void AssignNewInstrumentDetails(SurveyInstrumentDetails instDet)
        {
            instDet.ProjectId = this.ProjectId;
            instDet.SurveyId = this.ObjectId;
        }

        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyGPSReceiverDetails row
        /// to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if GPSReceiver details can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="gpsRecDet">
        /// Survey GPSReceiver details
        /// </param>
        public void AssignNewGPSReceiverDetails(SurveyGPSReceiverDetails gpsRecDet)
        {
            gpsRecDet.ProjectId = this.ProjectId;
            gpsRecDet.SurveyId = this.ObjectId;
        }

        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyGPSAntennaDetails
        /// row to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if GPSAntenna details can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="gpsAntDet">
        /// Survey GPSAntenna details
        /// </param>
        public void AssignNewGPSAntennaDetails(SurveyGPSAntennaDetails gpsAntDet)
        {
            gpsAntDet.ProjectId = this.ProjectId;
            gpsAntDet.SurveyId = this.ObjectId;
        }
        /// <summary>
        /// This is a public member method. Assigns new #Autodesk.Gis.Map.Survey.SurveyFieldNote
        /// row to the current survey and set all the nessasary information.
        /// </summary>
        /// <exception cref="System.Exception">Throw an exception if field note can not be
        /// set or access to the survey is denied.</exception>
        /// <param name="fieldNote"> 
        /// Project field note
        /// </param>
        public void AssignNewFieldNote(SurveyFieldNote fieldNote)
        {
            fieldNote.ProjectId = this.ProjectId;
            fieldNote.SurveyId = this.ObjectId;
        }

        /// <summary>
        /// This is a public member method. Updates the content of the unclassified group. 
        /// It checks which points of the unclassified group belong to the classified groups. If such
        /// points exist it removes them form the unclassified group.
        /// </summary>
        public void RefreshUnclassifiedPoints()
        {
            // Retrieve unclassified group first.
            SurveyPointGroup unclGrp = this.UnclassifiedPointGroup;
            // Retrieve points of the unclassified group
            Hashtable unclPnts = unclGrp.PointIds;
            // Check how many points belong to the unclassified group.
            if (unclPnts.Count == 0)
            {
                // Nothing to do
                return;
            }
            // Retrieve points of the classified groups
            Hashtable clsPnts = this.ClassifiedPointIds;
            // Retrieve points as an array
            List<long> pntsToRemove = new List<long>();
            // Ids are collected first and removed afterwards, because removing entries while
            // enumerating the Hashtable's keys would invalidate the enumerator.
            foreach (long curPnt in unclPnts.Keys)
            {
                if (clsPnts.ContainsKey(curPnt))
                {
                    pntsToRemove.Add(curPnt);
                }
            }
            if (pntsToRemove.Count > 0)
            {
                // The false flag keeps the removed points from being pushed back into an
                // unclassified group.
                unclGrp.RemovePoints(pntsToRemove.ToArray(), false);
            }
        }

        /// <summary>
        /// This is a public member.Save survey ot the DataSet.
        /// </summary>   
        public void Save()
        {
            // Unchanged rows are skipped. Rows in Added, Modified or Deleted state go to the
            // update manager.
            if (this._surveyRow.RowState == DataRowState.Unchanged)
            {
                return;
            }
            // check the editing property
            DataSet DS = (SurveyDB)this._surveyRow.Table.DataSet;
            SurveyUpdateManager dsKey = DS.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME]
                as SurveyUpdateManager;
            // If the DataSet carries no SurveyUpdateManager under DS_KEY_NAME, Save does nothing
            // and raises no error.
            if (dsKey != null)
            {
                dsKey.SaveRow(this._surveyRow);
            }
        }

        /// <summary>
        /// This is a public member.Set survey extended property.
        /// </summary>   
        /// <param name="name">
        /// Name of the parameter.
        /// </param>
        /// <param name="value">
        /// Property value.
        /// </param>
        /// <exception cref="System.Exception">Throw an exception if property can not be
        /// set or access to the survey is denied.</exception>
        public void SetExtendedProperty(string name, object value)
        {
            // The name is ignored, so every call overwrites the same single value.
            ExtendedProperties = value;
        }

        /// <summary>
        /// This is a public member.Set the specified extended property of the survey.
        /// </summary>
        /// <param name="name">
        /// Name of the parameter.
        /// </param> 
        /// <exception cref="System.Exception">Throw an exception if property can not be set or
        /// access to the survey is denied.</exception>
        /// <returns>
        /// Property value.
        /// </returns>  
        public object GetExtendedProperty(string name)
        {
            // We don't use specified name because only one extended description is stored
            return IsNull("ExtendedProperties") ? null : ExtendedProperties;
        }

        /// <summary>
        /// This is a public member. Returns true if the specified property was not assigned.
        /// </summary>
        /// <param name="propName">
        /// Property name.
        /// </param> 
        /// <returns>
        /// true if the specified property was not assigned; otherwise false.
        /// </returns>  
        public bool IsNull(string propName)
        {
            // DataRow.IsNull throws for a name that is not a column of the Survey table.
            return _surveyRow.IsNull(propName);
        }

        //end MEMEBERS

        #region Member

        /// <summary>
        /// Survey object ID column name.
        /// </summary>
        public static string SURVEY_ID_COL_NAME = "SurveyId";

        /// <summary>
        /// This leaves the row null, so any member that reads the row fails until a row is
        /// supplied.
        /// </summary>
        internal Survey()
        {
           _surveyRow = null;
        }

        internal Survey(SurveyDB.SurveyRow row)
        {
           _surveyRow = row;
        }

        internal SurveyDB.SurveyRow Data
        {
            get { return _surveyRow;  }
        }

        private SurveyDB.SurveyRow _surveyRow;

        #endregion
    }
}
