using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using Autodesk.Gis.Map.Survey.Resources;

namespace Autodesk.Gis.Map.Survey
{
	/// <summary>
	///  Class that represents a data row from Project table. User should not
	/// create an instance of this class.
	/// </summary>
	/// <remarks>
	/// There are internal constructors for this type.
	/// Those operations that apply for generally for all the properties of a project node 
	/// object are to be implemented here. Like marking as not deleted, dirty etc. Those apply
	/// to a particular property are implemented as part of that project object's property.
	/// </remarks>
	public class SurveyProject
	{

		SurveyDB.ProjectRow _projectRow;

		public bool IsNull(String propName)
		{
			return _projectRow.IsNull(propName);
		}


    public String VersionInfo
    {
      get
      {
        return _projectRow.VersionInfo;
      }
      set
      {
        _projectRow.VersionInfo = value;
      }
    }

    public DateTime TimeStamp
    {
      get
      {
        return _projectRow.TimeStamp;
      }
      set
      {
        _projectRow.TimeStamp = value;
      }
    }

    public String State
    {
      get
      {
        return _projectRow.State;
      }
      set
      {
        _projectRow.State = value;
      }
    }

    public bool ReadOnly
    {
      get
      {
        return _projectRow.ReadOnly;
      }
      set
      {
        _projectRow.ReadOnly = value;
      }
    }

    public String Name
    {
      get
      {
        return _projectRow.Name;
      }
      set
      {
        _projectRow.Name = value;
      }
    }

    public String Language
    {
      get
      {
        return _projectRow.Language;
      }
      set
      {
        _projectRow.Language = value;
      }
    }

    public Int32 LandXmlId
    {
      get
      {
        return _projectRow.LandXmlId;
      }
      set
      {
        _projectRow.LandXmlId = value;
      }
    }

    public String FileName
    {
      get
      {
        return _projectRow.FileName;
      }
      set
      {
        _projectRow.FileName = value;
      }
    }

    public String Description
    {
      get
      {
        return _projectRow.Description;
      }
      set
      {
        _projectRow.Description = value;
      }
    }

    public String CRC
    {
      get
      {
        return _projectRow.CRC;
      }
      set
      {
        _projectRow.CRC = value;
      }
    }

    public Int64 ObjectId
    {
      get
      {
        return _projectRow.ObjectId;
      }
      internal set
      {
        _projectRow.ObjectId = value;
      }
    }


    private Object ExtendedProperties
    {
      get
      {
        return _projectRow.ExtendedProperties;
      }
      set
      {
        // The row state is read before the assignment so the check below sees the state the row
        // had before this change.
        DataRowState drs = _projectRow.RowState;
        _projectRow.ExtendedProperties = value;
        // An Unchanged row stays Unchanged; an Added or Modified row keeps its pending edits for
        // Save.
        if (drs == DataRowState.Unchanged)
          _projectRow.AcceptChanges();
      }
    }

		/// <summary>
		/// Constructs a project object without a data row.
		/// </summary>
		internal SurveyProject()
		{
			// Any member that reads the row throws on an instance built this way until a row is
			// attached.
			_projectRow = null;
		}

		/// <summary>
		/// Constructs a project object
		/// </summary>
		/// <param name="row"> Data row object that represents the node behind 
		/// this node object.</param>
    internal SurveyProject(SurveyDB.ProjectRow row)
    {
			_projectRow = row;
		}

		/// <summary>
		///  Returns the SurveyDB.ProjectRow object associated with this
		/// object.
		/// </summary>
		internal SurveyDB.ProjectRow Data
		{
			get { return _projectRow; }
		}

		/// <summary>
		/// Indicates that this node is flagged for deletion.
		/// </summary>
		/// <returns> true if this node is flagged for deletion.</returns>
    public bool IsDeleted()
    {
      // A deleted row throws when its fields are read, so call this before using the properties of
      // a row that may have been deleted.
      return (DataRowState.Deleted == _projectRow.RowState);
    }

		/// <summary>
		/// Indicates whether the given project object is equal to this project object.
		/// </summary>
		/// <param name="proj"> Project object against which is tested this object for 
		/// its equality.</param>
		/// <returns>true if the given object is equal to this object.</returns>
		public bool Equals(SurveyProject proj)
		{
			// Compares the wrapped rows, not field values. Two wrappers over the same row are
			// equal; a null argument throws.
			return _projectRow.Equals(proj._projectRow);
		}

   /// <summary>
   /// Sets value to dbnull for the given field.
   /// </summary>
   ///<param name="name">Name of the field whose value is to be set to dbnull.</param>
		public void SetNull(String name)
		{
			// Writing DBNull directly avoids the typed setters, which do not accept null for
			// value-type columns.
			_projectRow[name] = System.DBNull.Value;
		}

		/// <summary>
		/// Throws if the name is empty, or if another project row already uses it. A row that
		/// matches only this project's own row is allowed.
		/// </summary>
		public void CheckKeyValue(String name)
		{
			// basic checks, nothing to do with db table behavior.
      if (name == null || name.Length == 0)
      {
        throw new Exception(
            String.Format(
                LocalizedStrings.GetString("ExcValueIsEmpty"), "Name"));
      }

			// since the column is unique, we cannot have an object that has a matching
			// name and different object id.
			SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
			// Only rows loaded into this DataSet are checked, not the whole database.
			DataTable dt = ds.Project;
			// select all the rows that match the given column and query value.
			String selectRow = SurveyDataAccess.OBJECT_NAME_COL_NAME
				+ "='" + name.Replace("'", "''") + "'";
			DataRow[] rows = dt.Select(selectRow);
			foreach (DataRow row in rows)
			{
				SurveyProject proj = new SurveyProject((SurveyDB.ProjectRow)row);
        if (!this.Equals(proj))
        {
          throw new Exception(
            String.Format(
                LocalizedStrings.GetString("ExcNameExist"), name));
        }

			}

		}


		public void AddReferenceToPoint(Int64 objectId)
		{
			// This getter creates the group when it is missing, so it does not come back null
			// here.
			SurveyPointGroup group = this.UnclassifiedPointGroup;
			if (group != null)
				group.AddReferenceToPoints(new Int64[] { objectId }, true);
		}

		/// <summary>
		/// A null or empty array is passed through to the group unchanged.
		/// </summary>
		public void AddReferenceToPoints(Int64[] objectIds)
		{
			SurveyPointGroup group = this.UnclassifiedPointGroup;
			if (group != null)
				group.AddReferenceToPoints(objectIds, true);
		}

		// Called when finalizing an import operation
		// to refresh the unclassified point group
		// removing the point references classified 
		// in other point groups
		public void RefreshUnclassifiedPoints()
		{
			// Point references from an import land in the unclassified group. Any id that is also
			// in a named group is removed here, so each point is either classified or
			// unclassified.
			SurveyPointGroup unPtGroup = this.UnclassifiedPointGroup;
			Hashtable unPtIds = unPtGroup.PointIds;
			// With no unclassified points there is nothing to reconcile, and the walk over every
			// classified group is skipped.
			if (unPtIds.Count == 0) return;
			// The unclassified group is excluded from this set. Without that, every unclassified
			// id would match itself and be removed.
			Hashtable cfPtIds = this.RecursiveClassifiedPointIds;
			List<long> cfUnPtIds = new List<long>();
			foreach (Int64 unPtId in unPtIds.Keys)
			{
				if (cfPtIds.ContainsKey(unPtId))
				{
					cfUnPtIds.Add(unPtId);
				}
			}
			// The ids are gathered first and removed afterwards, so the PointIds table is not
			// changed while it is being enumerated.
			if (cfUnPtIds.Count != 0)
				unPtGroup.RemovePoints(cfUnPtIds.ToArray(), false);
		}

		public void RemovePoint(Int64 objectId)
		{
			RemovePoints(new Int64[] { objectId });
		}
		public void RemovePoints(Int64[] objectIds)
		{
			// A null or empty array does nothing.
			if ((objectIds != null) && (objectIds.Length > 0))
			{
				// remove point from all surveys
				foreach (Survey survey in Surveys)
					if (survey != null)
						survey.RemovePoints(objectIds, false);
				// remove points from all point groups
				foreach (SurveyPointGroup pointGroup in PointGroups)
					if (pointGroup != null)
						pointGroup.RemovePoints(objectIds, false);
			}
		}

		public void RemovePoint(SurveyPoint point)
		{
			if (point != null)
				RemovePoints(new Int64[] { point.ObjectId });
		}

		/// <summary>
		/// Removes the references from surveys and project-level groups, including the unclassified
		/// group.
		/// </summary>
		public void RemoveAllPoints()
		{
			// remove points from all surveys
			foreach (Survey survey in Surveys)
				if (survey != null)
					survey.RemoveAllPoints(false);
			// remove all points from all point groups
			foreach (SurveyPointGroup pointGroup in PointGroups)
				if (pointGroup != null)
					pointGroup.RemoveAllPoints(false);
		}

		/// <summary>
		/// Deletes the points themselves rather than just their references. Only the unclassified
		/// group is affected.
		/// </summary>
		public void DeleteAllUnclassifiedPoints()
		{
			SurveyPointGroup unclassified = this.UnclassifiedPointGroup;
			if (unclassified != null)
				unclassified.DeleteAllPoints();
		}


		/// <summary>
		/// Only the foreign key is set. The child row is not added to a table here, and the
		/// project's ObjectId must already be assigned.
		/// </summary>
		public void AssignNewSurvey(Survey survey)
		{
			survey.ProjectId = this.ObjectId;
		}


		public void AssignNewApplication(SurveyApplication app)
		{
			app.ProjectId = this.ObjectId;
		}

		public void AssignNewUnits(SurveyUnits units)
		{
			units.ProjectId = this.ObjectId;
		}

		public void AssignNewCoordinateSystem(SurveyCoordinateSystem cs)
		{
			cs.ProjectId = this.ObjectId;
		}

		public void AssignNewPointGroup(SurveyPointGroup pointGroup)
		{
			pointGroup.ProjectId = this.ObjectId;
		}

		public void AssignNewPoint(SurveyPoint point)
		{
			point.ProjectId = this.ObjectId;
		}

		/// <summary>
		///  Returns the SurveyUnits object associated with this project.
		/// </summary>
		public SurveyUnits Units
		{
			get
			{
				SurveyUnits units = null;
				SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
				DataTable dt = ds.Units;
				// Project-level rows have a null survey id. Rows that carry a survey id belong to
				// a survey and are skipped. When several rows match, the first one is used.
				String selectRow = String.Format(
					"IsNull({0}, -1) = -1 and {1} = {2:d}",
					SurveyDataAccess.SURVEY_ID_COL_NAME,
					SurveyDataAccess.PROJECT_ID_COL_NAME,
					_projectRow.ObjectId);
				DataRow[] rows = dt.Select(selectRow);
				if ((rows != null) && (rows.Length > 0))
					units = new SurveyUnits((SurveyDB.UnitsRow)rows[0]);
				return units;
			}
		}

		/// <summary>
		///  Returns the SurveyCoordinateSystem object associated with this project.
		/// </summary>
		public SurveyCoordinateSystem CoordinateSystem
		{
			get
			{
				SurveyCoordinateSystem coordSys = null;
				SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
				DataTable dt = ds.CoordinateSystem;
				String selectRow = String.Format(
					"IsNull({0}, -1) = -1 and {1} = {2:d}",
					SurveyDataAccess.SURVEY_ID_COL_NAME,
					SurveyDataAccess.PROJECT_ID_COL_NAME,
					_projectRow.ObjectId);
				DataRow[] rows = dt.Select(selectRow);
				if ((rows != null) && (rows.Length > 0))
					coordSys = new SurveyCoordinateSystem(
							(SurveyDB.CoordinateSystemRow)rows[0]);
				return coordSys;
			}
		}

		/// <summary>
		///  Returns the SurveyApplication object associated with this project.
		/// </summary>
		public SurveyApplication Application
		{
			get
			{
				SurveyApplication app = null;
				SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
				DataTable dt = ds.Application;
				// Without a survey-id filter, any application row with this project id matches,
				// and the first one is returned.
				String selectRow = String.Format(
					SurveyDataAccess.PROJECT_ID_COL_NAME + "={0:d}",
					_projectRow.ObjectId);
				DataRow[] rows = dt.Select(selectRow);
				if ((rows != null) && (rows.Length > 0))
					app = new SurveyApplication((SurveyDB.ApplicationRow)rows[0]);
	  		return app;
			}
		}

		/// <summary>
		/// Returns all the children surveys.
		/// </summary>
		public SurveyCollection Surveys
		{
			get
			{
				SurveyCollection surveys = new SurveyCollection();
				SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
				DataTable dt = ds.Survey;
				String selectRow = String.Format(
					SurveyDataAccess.PROJECT_ID_COL_NAME + "={0:d}",
					_projectRow.ObjectId);
				DataRow[] rows = dt.Select(selectRow);
				foreach (DataRow row in rows)
					surveys.Add(new Survey((SurveyDB.SurveyRow)row));
				return surveys;
			}
		}

		/// <summary>
		/// Returns the number of survey points which
		/// belongs to this project
		/// </summary>
		public long NumberOfPoints
		{
			get
			{
				long nResult = 0;
				// A point can belong to more than one group, so ids are deduplicated. A point in
				// two groups counts once.
				SurveyPointGroupCollection ptGroups = this.RecursivePointGroups;
				Hashtable ptIds = new Hashtable();
				foreach (SurveyPointGroup ptGroup in ptGroups)
				{
					SurveyPointCollection pts = ptGroup.Points;
					foreach (SurveyPoint pt in pts)
					{
						Int64 id = pt.ObjectId;
						if (!ptIds.ContainsKey(id))
						{
							ptIds.Add(id, null);
							nResult++;
						}
					}
				}
				return nResult;
			}
		}

		/// <summary>
		///  Returns all survey point objects which belongs to this project.
		/// </summary>
		public SurveyPointCollection Points
		{
			get
			{
				SurveyPointCollection points = new SurveyPointCollection();
				// The order follows the order of the groups, and within each group the order of
				// its points. The first occurrence of each id wins.
				SurveyPointGroupCollection ptGroups = this.RecursivePointGroups;
				Hashtable ptIds = new Hashtable();
				foreach (SurveyPointGroup ptGroup in ptGroups)
				{
					SurveyPointCollection pts = ptGroup.Points;
					foreach (SurveyPoint pt in pts)
					{
						Int64 id = pt.ObjectId;
						if (!ptIds.ContainsKey(id))
						{
							ptIds.Add(id, null);
							points.Add(pt);
						}
					}
				}
				return points;
			}
		}

		internal Hashtable RecursiveClassifiedPointIds
		{
			get
			{
				Hashtable ptIds = new Hashtable();
				SurveyPointGroupCollection ptGroups =
					this.RecursiveClassifiedPointGroups;
				foreach (SurveyPointGroup ptGroup in ptGroups)
				{
					SurveyPointCollection pts = ptGroup.Points;
					foreach (SurveyPoint pt in pts)
					{
						// Only the keys matter. Setting them through the indexer makes a repeated
						// id a no-op instead of an exception.
						ptIds[pt.ObjectId] = null;
					}
				}
				return ptIds;
			}
		}

		public SurveyPointCollection RecursiveClassifiedPoints
		{
			get
			{
				SurveyPointCollection points = new SurveyPointCollection();
				SurveyPointGroupCollection ptGroups = this.RecursiveClassifiedPointGroups;
				Hashtable ptIds = new Hashtable();
				foreach (SurveyPointGroup ptGroup in ptGroups)
				{
					SurveyPointCollection pts = ptGroup.Points;
					foreach (SurveyPoint pt in pts)
					{
						Int64 id = pt.ObjectId;
						if (!ptIds.ContainsKey(id))
						{
							ptIds.Add(id, null);
							points.Add(pt);
						}
					}
				}
				return points;
			}
		}

		public SurveyPointGroup UnclassifiedPointGroup
		{
			get
			{
				SurveyPointGroup unclassified = null;
				SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
				DataTable dt = ds.PointGroup;
				// The unclassified group is the project-level group with a null or empty name.
				String selectRow = String.Format(
					"{0}={1:d} AND IsNull({2}, -1)=-1 AND IsNull({3}, '')=''",
					SurveyDataAccess.PROJECT_ID_COL_NAME, this._projectRow.ObjectId, 
					SurveyDataAccess.SURVEY_ID_COL_NAME, 
					SurveyDataAccess.OBJECT_NAME_COL_NAME);
				DataRow[] rows = dt.Select(selectRow);
				if ((rows == null) || (rows.Length == 0))
				{
					// Reading this property creates and queues a new group row when none exists,
					// so it changes the DataSet as a side effect.
					unclassified = new SurveyPointGroup(ds.PointGroup.NewPointGroupRow());
					// Assign the unclassified point group to the project
					this.AssignNewPointGroup(unclassified);
					// Add unclassified point group to the dataset
					ds.PointGroup.Rows.Add(unclassified.Data);
					// The row is queued only if an update manager is attached to the DataSet.
					unclassified.Save();
				}
				else
					unclassified = new SurveyPointGroup((SurveyDB.PointGroupRow)rows[0]);
				return unclassified;
			}
		}

		/// <summary>
		///  Returns all the children classified point group objects. 
		/// </summary>
		public SurveyPointGroupCollection ClassifiedPointGroups
			{
			get
				{
				SurveyPointGroupCollection pointGroups = new SurveyPointGroupCollection();
				SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
				DataTable dt = ds.PointGroup;
				// This uses the same filter as the unclassified group, except that the name is not
				// empty.
				String selectRow = String.Format(
					"{0}={1:d} AND IsNull({2}, -1)=-1 AND IsNull({3}, '')<>''",
					SurveyDataAccess.PROJECT_ID_COL_NAME, this._projectRow.ObjectId,
					SurveyDataAccess.SURVEY_ID_COL_NAME,
					SurveyDataAccess.OBJECT_NAME_COL_NAME);
				DataRow[] rows = dt.Select(selectRow);
				foreach (DataRow row in rows)
					pointGroups.Add(new SurveyPointGroup((SurveyDB.PointGroupRow)row));
				return pointGroups;
				}
			}

		public SurveyPointGroupCollection RecursiveClassifiedPointGroups
		{
			get
			{
				// RecursivePointGroups also includes groups owned by surveys, not only
				// project-level groups.
				SurveyPointGroupCollection ptGroups = this.RecursivePointGroups;
				SurveyPointGroup unclassified = this.UnclassifiedPointGroup;
				foreach (SurveyPointGroup ptGroup in ptGroups)
				{
					// This getter may create the unclassified group if it is missing.
					if (unclassified.Equals(ptGroup))
					{
						// The method returns right after Remove, so the enumeration never
						// continues over a modified collection. At most one group matches.
						ptGroups.Remove(ptGroup);
						return ptGroups;
					}
				}
				return ptGroups;
			}
		}

	/// <summary>
	///  Returns all the children point group objects. 
	/// </summary>
	public SurveyPointGroupCollection RecursivePointGroups
		{
		get
			{
			SurveyPointGroupCollection pointGroups = new SurveyPointGroupCollection();
			SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
			DataTable dt = ds.PointGroup;
			String selectRow = String.Format(
                "{0}={1:d}", SurveyDataAccess.PROJECT_ID_COL_NAME,
				this._projectRow.ObjectId);
			// There is no survey-id filter, so groups owned by surveys are included as well.
			DataRow[] rows = dt.Select(selectRow);
			foreach (DataRow row in rows)
				pointGroups.Add(new SurveyPointGroup((SurveyDB.PointGroupRow)row));
			return pointGroups;
			}
		}


		public SurveyPointGroupCollection PointGroups
		{
			get
			{
				SurveyPointGroupCollection pointGroups = new SurveyPointGroupCollection();
				SurveyDB ds = (SurveyDB)_projectRow.Table.DataSet;
				DataTable dt = ds.PointGroup;
				// The filter keeps project-level groups only, which includes the unclassified
				// group.
				String selectRow = String.Format(
					"{0}={1:d} AND IsNull({2}, -1)=-1",
					SurveyDataAccess.PROJECT_ID_COL_NAME, 
					this._projectRow.ObjectId, 
					SurveyDataAccess.SURVEY_ID_COL_NAME);
				DataRow[] rows = dt.Select(selectRow);
				foreach (DataRow row in rows)
					pointGroups.Add(new SurveyPointGroup((SurveyDB.PointGroupRow)row));
				return pointGroups;
			}
		}

		/// <summary>
		/// Save only hands the row to the update manager for a later batch. Without a manager in
		/// the DataSet's extended properties, nothing is queued.
		/// </summary>
		public void Save()
		{
			// if it is in unchanged state do not do anything and return
			if (this._projectRow.RowState == DataRowState.Unchanged)
				return;
			// Retrieve the associated data set with the refrenced row
			DataSet ds = _projectRow.Table.DataSet;
			// Retrieve the Survey Update Manager object if available
			SurveyUpdateManager sum;
			Object obj = ds.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
			sum = obj as SurveyUpdateManager;
			// if it is a SurveyUpdateManager
			if ((sum != null))
			{
				// Form a batch of changes to be updated later
				sum.SaveRow(_projectRow);
			}
		}

    public void SetExtendedProperty(String name, object value)
    {
      ExtendedProperties = value;
    }

    /// <summary>
    /// The null check comes first because the typed getter throws on DBNull.
    /// </summary>
    public object GetExtendedProperty(String name)
    {
      if (IsNull("ExtendedProperties"))
        return null;
      return ExtendedProperties;
    }

	}
}
