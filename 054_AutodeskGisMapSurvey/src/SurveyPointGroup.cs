/*
 * Wraps one typed PointGroup row of a SurveyDB dataset and manages which survey points belong to
 * that group. Membership is held as link rows in the PointGroupList table, one point id and one
 * group id each. Every added or deleted link row is passed to the SurveyUpdateManager kept in the
 * dataset's ExtendedProperties, when one is there. Reads of membership walk two relations: group
 * row to link rows, then link row to point rows. A group whose Name column is null is an
 * unclassified group, and adds and removes on named groups move ids out of, or hand them back to,
 * the unclassified groups of the parent survey and project.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;

using Autodesk.Gis.Map.Survey;

namespace Autodesk.Gis.Map.Survey
{
	#region Point Group

	public class SurveyPointGroup : SurveyObject
	{
		#region Pubic Properties



		/// <summary>
		/// Link table rows are built by index in AddReferenceToPoints and AddPointGroupListLink,
		/// with column 0 as the point id and column 1 as the group id, so the table's column order
		/// must match.
		/// </summary>
		public static string POINTGROUPLIST_NAME = "PointGroupList";


		/// <summary>
		/// Column names used in link table filters; RemovePoints and RemoveAllPoints select rows by
		/// them, so they must name the same columns that the inserts fill by index.
		/// </summary>
		public static string GROUPID_NAME = "GroupId";
		public static string POINTID_NAME = "PointId";
		public static string GROUP_NAME = "Name";


		#endregion

        /// <summary>
        /// Backing row for every property and method; it is set only by the constructors.
        /// </summary>
        private SurveyDB.PointGroupRow _pointGroupRow;
   
		#region internal methods
        /// <summary>
        /// Callers test an optional column such as SurveyId or Name with this before reading it, as
        /// the methods below do, because a null cell means "not in a survey" or "unclassified".
        /// </summary>
        public bool IsNull(string propName)
        {
            return _pointGroupRow.IsNull(propName);
        }
        public short ZoneNumber {
            get { return _pointGroupRow.ZoneNumber;}
            set { _pointGroupRow.ZoneNumber = value;}
        }
        public long SurveyId {
            get { return _pointGroupRow.SurveyId;}
            set { _pointGroupRow.SurveyId = value;}
        }
        public string State {
            get { return _pointGroupRow.State;}
            set { _pointGroupRow.State = value;}
        }
        public long ProjectId {
            get { return _pointGroupRow.ProjectId;}
            set { _pointGroupRow.ProjectId = value;}
        }
        public string Name {
            get { return _pointGroupRow.Name;}
            set { _pointGroupRow.Name = value;}
        }
        public string Description {
            get { return _pointGroupRow.Description;}
            set { _pointGroupRow.Description = value;}
        }
        public string DTMAttribute {
            get { return _pointGroupRow.DTMAttribute;}
            set { _pointGroupRow.DTMAttribute = value;}
        }
        public string Code {
            get { return _pointGroupRow.Code;}
            set { _pointGroupRow.Code = value;}
        }
        public long ObjectId {
            get { return _pointGroupRow.ObjectId;}
            internal set { _pointGroupRow.ObjectId = value;}
        }

        public bool Visible {
            get { return _pointGroupRow.Visible;}
            // An Unchanged row stays Unchanged; a row with pending edits keeps them for Save.
            set { DataRowState state = _pointGroupRow.RowState;
                _pointGroupRow.Visible = value;
                if (state == DataRowState.Unchanged)
                    _pointGroupRow.AcceptChanges();
            }
        }

        /// <summary>
        /// Reached only through SetExtendedProperty and GetExtendedProperty; the setter keeps an
        /// Unchanged row Unchanged in the same way as Visible.
        /// </summary>
        private object ExtendedProperties {
            get { return _pointGroupRow.ExtendedProperties;}
            // An Unchanged row stays Unchanged; a row with pending edits keeps them for Save.
            set { DataRowState state = _pointGroupRow.RowState;
                _pointGroupRow.ExtendedProperties = value;
                if (state == DataRowState.Unchanged)
                    _pointGroupRow.AcceptChanges();
            }
        }



        internal SurveyPointGroup()
		{
            _pointGroupRow = null; 
		}

		/// <summary>
		/// Wraps the given row itself, so edits through this object change that row, and two
		/// wrappers around one row are Equal.
		/// </summary>
		internal SurveyPointGroup(SurveyDB.PointGroupRow ptGroup)
		{
            _pointGroupRow = ptGroup;
		}

		internal SurveyDB.PointGroupRow Data
		{
            get { return _pointGroupRow;}
		}


		/// <summary>
		/// Works only on a row still in its table; a Deleted row keeps its RowState until its
		/// changes are accepted.
		/// </summary>
		public bool IsDeleted()
		{
			return (_pointGroupRow.RowState == DataRowState.Deleted);
		}

		/// <summary>
		/// Compares the wrapped rows with DataRow.Equals, which is reference equality, so two
		/// wrappers around the same row match and two rows with equal values do not.
		/// </summary>
		public bool Equals(SurveyPointGroup group)
		{
			return _pointGroupRow.Equals(group._pointGroupRow);
		}



        public void SetNull(string name)
        {
            this._pointGroupRow[name] = System.DBNull.Value;
        }

		/// <summary>
		/// Throws when another group in the same scope already has this name. The scope is the
		/// project plus this group's survey, or the project with no survey when SurveyId is null. A
		/// match on this row itself is skipped through Equals, so renaming a group and checking
		/// again does not reject its own row.
		/// </summary>
		public void CheckKeyValue(string name)
		{
			if (name  == null || name.Length == 0)
				throw new Exception(string.Format(Resources.LocalizedStrings.GetString("ExcValueIsEmpty"),
												  "Name"));
            
			SurveyDB ds = (SurveyDB)this._pointGroupRow.Table.DataSet;
			DataTable table = ds.PointGroup;
			// Quotes are doubled so the name stays one DataTable filter literal: a name such as
			// O'Neil becomes O''Neil inside the quotes.
			string escapedName = name.Replace("'", "''");
			string filter;
			// IsNull(SurveyId, -1) = -1 matches rows whose SurveyId is null as well as rows where
			// it is -1.
			if (this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME))
				filter = string.Format("{0} = '{1}' AND {2} = {3:d} AND IsNull({4}, -1) = -1",
                              SurveyDataAccess.OBJECT_NAME_COL_NAME, escapedName,
							  SurveyDataAccess.PROJECT_ID_COL_NAME, this.ProjectId,
                              SurveyDataAccess.SURVEY_ID_COL_NAME);
			else
				filter = string.Format("{0} = '{1}' AND {2} = {3:d} AND {4} = {5:d}",
                              SurveyDataAccess.OBJECT_NAME_COL_NAME,  escapedName,
							  SurveyDataAccess.PROJECT_ID_COL_NAME, this.ProjectId,
                              SurveyDataAccess.SURVEY_ID_COL_NAME, this.SurveyId);
            DataRow[] rows = table.Select(filter);
			foreach (DataRow row in rows)
			{
				SurveyPointGroup pntGroup = new SurveyPointGroup((SurveyDB.PointGroupRow) row);
				if (!Equals(pntGroup))
					throw new Exception(string.Format(Resources.LocalizedStrings.GetString("ExcNameExist"), name));
			}
			
		}


		/// <summary>
		/// Returns the parent survey's unclassified group when this group has a SurveyId and the
		/// project is not forced; otherwise the parent project's. It returns null when the parent
		/// row is not found.
		/// </summary>
		private SurveyPointGroup GetUnclassifiedParentPointGroup(EnforcedParentType enforcedParent)
		{
			long surveyId = this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME) ? -1 : this.SurveyId;
			long projectId = this.IsNull(SurveyDataAccess.PROJECT_ID_COL_NAME) ? -1 : this.ProjectId;

            if (enforcedParent != EnforcedParentType.Project && surveyId != -1)
            {
                Survey survey = this.ParentSurvey;
                return survey == null ? null : survey.UnclassifiedPointGroup;
            }
            else
            {
                SurveyProject proj = this.ParentProject;
                return proj == null ? null : proj.UnclassifiedPointGroup;
            }
		}


		/// <summary>
		/// Like the overload above, but also hands back the ids already classified in that parent:
		/// the survey's ClassifiedPointIds or the project's RecursiveClassifiedPointIds. When no
		/// parent is found, points is left as passed in and null is returned.
		/// </summary>
		private SurveyPointGroup GetUnclassifiedParentPointGroup(EnforcedParentType enforcedParent,
																 ref System.Collections.Hashtable points)
		{

            long surveyId = this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME) ? -1 : this.SurveyId;
            long projectId = this.IsNull(SurveyDataAccess.PROJECT_ID_COL_NAME) ? -1 : this.ProjectId;

            if (enforcedParent != EnforcedParentType.Project && surveyId != -1)
            {
                Survey survey = this.ParentSurvey;
                if (survey != null)
                {
                    points = survey.ClassifiedPointIds;
                    return survey.UnclassifiedPointGroup;
                }
            }
            else
            {
                SurveyProject proj = this.ParentProject;
                if (proj != null)
                {
                    points = proj.RecursiveClassifiedPointIds;
                    return proj.UnclassifiedPointGroup;
                }
            }
            return null;
		}



		/// <summary>
		/// Each read runs a Select on the Survey table by this group's SurveyId and builds a new
		/// wrapper, or returns null if no row matches.
		/// </summary>
		private Survey ParentSurvey
		{
			get
			{
				SurveyDB ds = (SurveyDB)this._pointGroupRow.Table.DataSet;
				DataTable table = ds.Survey;
				string filter = string.Format("{0}={1:d}",SurveyDataAccess.OBJECT_ID_COL_NAME , this._pointGroupRow.SurveyId);
				DataRow[] rows = table.Select(filter);
				return rows.Length > 0 ? new Survey((SurveyDB.SurveyRow)rows[0]) : null;
			}
		}


		private SurveyProject ParentProject
		{
			get
			{
				SurveyDB ds = (SurveyDB)this._pointGroupRow.Table.DataSet;
				DataTable table = ds.Project;
				string filter = string.Format("{0}={1:d}", SurveyDataAccess.OBJECT_ID_COL_NAME , this._pointGroupRow.ProjectId);
				DataRow[] rows = table.Select(filter);
				return rows.Length > 0 ? new SurveyProject((SurveyDB.ProjectRow)rows[0]) : null;
			}
		}


		/// <summary>
		/// Hands ids that were just unlinked from this group to a parent. An unclassified group
		/// with a survey passes them to the project. A named group passes them to its survey, or to
		/// the project when it has no survey. An unclassified group with no survey passes them
		/// nowhere.
		/// </summary>
		private void RefreshUnclassifiedAfterRemove(long[] objectIds)
		{
            
			if (this.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME)) // the unclassified
			{
				if (!this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME) )
				{
					SurveyProject project = this.ParentProject;
					if (project != null)
					{
						project.AddReferenceToPoints(objectIds);
					}
				}
			}
			else
			{
				if (this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME))
				{
					SurveyProject project = this.ParentProject;
					if (project != null)
					{
						project.AddReferenceToPoints(objectIds);
					}
				}
				else
				{
					Survey survey = this.ParentSurvey;
					if (survey != null)
					{
						survey.AddReferenceToPoints(objectIds);
					}
				}
			}
       
		}


		/// <summary>
		/// After ids join a named group, takes them out of the survey's unclassified group (only
		/// when this group has a survey) and then out of the project's. Example: ids {5, 7}, survey
		/// unclassified holds 7, project unclassified holds 5, so 7 is removed from the first and 5
		/// from the second.
		/// </summary>
		private void RefreshUnclassifiedAfterAdd(long[] objectIds)
		{
			if (objectIds == null || objectIds.Length == 0)
				return;

			System.Collections.Hashtable list = new System.Collections.Hashtable();

			SurveyPointGroup uncGroup = null;
            if (!this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME))
			{
				uncGroup = GetUnclassifiedParentPointGroup(EnforcedParentType.None);
				if (uncGroup != null)
				{
					System.Collections.Hashtable points = uncGroup.PointIds;
					foreach (long id in objectIds)
					{
						if (points.ContainsKey(id))
							list[id] = null;
					}
					if (list.Count != 0)
					{
						long[] removeList = new long[list.Count];
						list.Keys.CopyTo(removeList, 0);
						// Passing false keeps this removal from starting another unclassified
						// refresh.
						uncGroup.RemovePoints(removeList, false);
					}
				}
			}

			uncGroup = GetUnclassifiedParentPointGroup(EnforcedParentType.Project);
			if (uncGroup != null)
			{
				// The same Hashtable is reused as a set for the project pass, so it is cleared
				// first.
				list.Clear();
				System.Collections.Hashtable points = uncGroup.PointIds;
				foreach (long id in objectIds)
				{
					if (points.ContainsKey(id))
						list[id] = null;
				}
				if (list.Count != 0)
				{
					long[] removeList = new long[list.Count];
					list.Keys.CopyTo(removeList, 0);
					uncGroup.RemovePoints(removeList,false);
				}
			}
		}




		public void AddReferenceToPoint(long objectId)
		{
            this.AddReferenceToPoints(new long[] { objectId}, true);
		}

        internal void AddReferenceToPoint(long objectId, bool updateUnclassified)
        {
            this.AddReferenceToPoints(new long[] { objectId }, updateUnclassified);
        }

		public void AddReferenceToPoints(long[] objectIds)
		{
            this.AddReferenceToPoints(objectIds, true);
		}



        /// <summary>
        /// Runs for an unclassified group. It adds to this group only the ids its parent has not
        /// already classified. Example: ids {1, 2, 3} with classified {2} adds 1 and 3. When this
        /// group has a survey, any of those added ids still held by the project's unclassified
        /// group are then removed from it. If no parent is found, nothing is added.
        /// </summary>
        private void AddReferencePointsToUnclassified(long[] objectIds)
        {
            System.Collections.Hashtable list = new System.Collections.Hashtable();
            System.Collections.Hashtable uncinList = new System.Collections.Hashtable();

            System.Collections.Hashtable setPoints = null;
            SurveyPointGroup pgUnc = GetUnclassifiedParentPointGroup(EnforcedParentType.None, ref setPoints);
            if (pgUnc == null) return;

            if (setPoints == null)
                setPoints = new System.Collections.Hashtable();
            foreach (long id in objectIds)
            {
                if (!setPoints.ContainsKey(id))
                    list[id] = null;
            }

            if (list.Count != 0)
            {
                long[] removeList = new long[list.Count];
                list.Keys.CopyTo(removeList, 0);
                // Passing false writes the link rows directly instead of routing back into this
                // method again.
                this.AddReferenceToPoints(removeList, false);

                if (!this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME))
                {
                    pgUnc = GetUnclassifiedParentPointGroup(EnforcedParentType.Project);
                    if (pgUnc != null)
                    {
                        System.Collections.Hashtable points = pgUnc.PointIds;
                        foreach (long id in list.Keys)
                        {
                            if (points.ContainsKey(id))
                                uncinList[id] = null;
                        }
      
                        if (uncinList.Count != 0)
                        {
                            removeList = new long[uncinList.Count];
                            uncinList.Keys.CopyTo(removeList, 0);
                            pgUnc.RemovePoints(removeList,false);
                        }
                    }

                }
            }                  
        }

        /// <summary>
        /// Links each id not yet in this group and passes the new row to the updater. The
        /// membership set is read once before the loop. The unclassified refresh runs only when
        /// updateUnclassified is true and at least one row was added, and it receives the full
        /// objectIds array.
        /// </summary>
        internal void AddReferenceToPoints(long[] objectIds, bool updateUnclassified)
		{
			if (objectIds == null || objectIds.Length == 0)
				return;

            // An unclassified group (null Name) goes through the filtering path so it only gains
            // points that no other group of the parent holds.
            if (updateUnclassified && this.IsNull(SurveyDataAccess.OBJECT_NAME_COL_NAME))
            {
                AddReferencePointsToUnclassified(objectIds);
                return;
            }

			bool added = false;
			DataSet set = this._pointGroupRow.Table.DataSet;
			SurveyUpdateManager updater = set.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;

			DataTable table = set.Tables[POINTGROUPLIST_NAME];

			System.Collections.Hashtable points = this.PointIds;


			foreach (long id in objectIds)
			{


				if (!points.ContainsKey(id))
				{
					added = true;
                    DataRow row = table.NewRow();
					row[0] = id;
					row[1] = this._pointGroupRow.ObjectId;
					table.Rows.Add(row);
					if (updater != null)
						updater.SaveRow(row);
				}
		
			}

			if (added)
            {
                if (updateUnclassified)
				    RefreshUnclassifiedAfterAdd(objectIds);
            }
		}


		public void RemovePoint(long objectId)
		{
            this.RemovePoints(new long[] { objectId}, true);
		}

		public void RemovePoints(long[] objectIds)
		{
            this.RemovePoints(objectIds, true);
		}


		/// <summary>
		/// Does nothing unless the dataset, its updater and the link table are all present. Each
		/// matching link row is deleted before SaveRow so the updater sees it as Deleted. The
		/// refresh then receives every requested id, including ids that had no link.
		/// </summary>
		internal void RemovePoints(long[] objectIds, bool updateUnclassified)
		{
			if (objectIds == null || objectIds.Length == 0)
				return;

            DataSet set = this._pointGroupRow.Table.DataSet;
            if (set != null)
            {
                SurveyUpdateManager updater = set.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;
                if (updater != null)
                {
                    DataTable table = set.Tables[POINTGROUPLIST_NAME];
                    if (table != null)
                    {
                        foreach (long id in objectIds)
                        {
                            string filter = string.Format("{0} = {1:d} AND {2} = {3:d}", SurveyPointGroup.POINTID_NAME,
                                id,
                                SurveyPointGroup.GROUPID_NAME, this._pointGroupRow.ObjectId);
                            DataRow[] rows = table.Select(filter);
                            foreach (DataRow row in rows)
                            {
                                row.Delete();
                                updater.SaveRow(row);
                            }
                        }

                        if (updateUnclassified)
                            RefreshUnclassifiedAfterRemove(objectIds);
                    }
                }
            }
		}


		/// <summary>
		/// Public form that always hands the unlinked ids back to the parent survey or project.
		/// </summary>
		public void RemoveAllPoints()
		{
            this.RemoveAllPoints(true);            
		}

        /// <summary>
        /// Unlinks every point of this group. When updateUnclassified is true, ids are collected in
        /// a Hashtable keyed by id, so each point is reported once to
        /// RefreshUnclassifiedAfterRemove.
        /// </summary>
        internal void RemoveAllPoints(bool updateUnclassified)
        {
            DataSet set = this._pointGroupRow.Table.DataSet;
            if (set != null)
            {
                SurveyUpdateManager updater = set.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;
                if (updater != null)
                {
                    DataTable table = set.Tables[POINTGROUPLIST_NAME];
                    if (table != null)
                    {
                        System.Collections.Hashtable pointIds = new System.Collections.Hashtable();
                        string filter = string.Format(GROUPID_NAME + "={0:d}", this._pointGroupRow.ObjectId);
                        DataRow[] rows = table.Select(filter);
                        foreach (DataRow row in rows)
                        {
                            if (updateUnclassified)
                            {
                                long id = (long)row[0];
                                pointIds[id] = id; 
                            }
                            row.Delete();
                            updater.SaveRow(row);
                        }

                        if (updateUnclassified && pointIds.Count != 0)
                        {
                            long[] objectIds = new long[pointIds.Count];
                            pointIds.Keys.CopyTo(objectIds, 0);
                            RefreshUnclassifiedAfterRemove(objectIds);
                        }
                    }
                }
            }
        }

		/// <summary>
		/// Unlike RemoveAllPoints, this follows the relations and deletes the point rows
		/// themselves, then each link row, saving each one. No unclassified group is updated.
		/// </summary>
		public void DeleteAllPoints()
		{
            DataSet set = this._pointGroupRow.Table.DataSet;
            if (set != null)
            {
                SurveyUpdateManager updater = set.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;
                if (updater != null)
                {
                    // Point rows are read from each link row before that link row is deleted,
                    // because they are reached through the link row's relation.
                    DataRow[] uncPointGroups = this._pointGroupRow.GetChildRows(SurveyEngine.POINTGROUP_TO_LIST_REL);
                    foreach (DataRow pgToList in uncPointGroups)
                    {
                        DataRow[] pRows = pgToList.GetChildRows(SurveyEngine.LIST_TO_POINT_REL);
                        foreach (DataRow pRow in pRows)
                        {
                            pRow.Delete();
                            updater.SaveRow(pRow);
                        }
                        pgToList.Delete();
                        updater.SaveRow(pgToList);
                    }
                }
            }
		}


		/// <summary>
		/// Puts a new point in this group's project, and in its survey only when the group has one;
		/// it does not create a link row.
		/// </summary>
		public void AssignNewPoint(SurveyPoint pnt)
		{
			pnt.ProjectId = ProjectId;
            if (!this.IsNull(SurveyDataAccess.SURVEY_ID_COL_NAME))
				pnt.SurveyId = this.SurveyId;
		}


		/// <summary>
		/// Adds a link row without checking existing membership and without moving the point out of
		/// any unclassified group.
		/// </summary>
		public void AddPointGroupListLink(SurveyPoint pnt)
	   {
			DataSet set = this._pointGroupRow.Table.DataSet;
			SurveyUpdateManager updater = set.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;
			DataTable table = set.Tables[POINTGROUPLIST_NAME];
			DataRow row = table.NewRow();
			row[0] = pnt.ObjectId;
			row[1] = this._pointGroupRow.ObjectId;
			table.Rows.Add(row);
			if (updater != null)
				updater.SaveRow(row);
		}

        /// <summary>
        /// Same as the public overload, but takes the point id directly.
        /// </summary>
        internal void AddPointGroupListLink(long pointId)
        {
            DataSet set = this._pointGroupRow.Table.DataSet;
            SurveyUpdateManager updater = set.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME] as SurveyUpdateManager;
            DataTable table = set.Tables[POINTGROUPLIST_NAME];
            DataRow row = table.NewRow();
            row[0] = pointId;
            row[1] = this._pointGroupRow.ObjectId;
            table.Rows.Add(row);
            if (updater != null)
                updater.SaveRow(row);
        }

		/// <summary>
		/// Counts point rows reached through the two relations, so a link row whose point row
		/// cannot be found adds nothing.
		/// </summary>
		public long NumberOfPoints
		{
			get
			{
				long pointNumber = 0;
                DataRow[] allGroup = this._pointGroupRow.GetChildRows(SurveyEngine.POINTGROUP_TO_LIST_REL);
                foreach (DataRow row in allGroup)
                {

                    DataRow[] points = row.GetChildRows(SurveyEngine.LIST_TO_POINT_REL);
                    foreach (DataRow group in points)
                        pointNumber++;
                }
				return pointNumber;
			}
		}


		/// <summary>
		/// Builds a new collection of wrappers on each read; the wrappers share the underlying
		/// point rows.
		/// </summary>
		public SurveyPointCollection Points
		{
			get
			{
				SurveyPointCollection pnts = new SurveyPointCollection();

                DataRow[] allGroup = this._pointGroupRow.GetChildRows(SurveyEngine.POINTGROUP_TO_LIST_REL);
                foreach (DataRow row in allGroup)
                {

                    DataRow[] points = row.GetChildRows(SurveyEngine.LIST_TO_POINT_REL);
                    foreach (DataRow group in points)
                    {
                        SurveyPoint pnt = new SurveyPoint((SurveyDB.SurveyPointRow)group);
						pnts.Add(pnt);
                    }
                }
				return pnts;
			}
		}


        /// <summary>
        /// Hashtable used as a set: keys are point ObjectIds and values are null. A new table is
        /// built on each read, so callers hold a snapshot that later adds do not update.
        /// </summary>
        internal System.Collections.Hashtable PointIds
		{
			get
			{
				System.Collections.Hashtable ids = new System.Collections.Hashtable();
                DataRow[] allGroup = this._pointGroupRow.GetChildRows(SurveyEngine.POINTGROUP_TO_LIST_REL);
                foreach (DataRow row in allGroup)
                {

                    DataRow[] points = row.GetChildRows(SurveyEngine.LIST_TO_POINT_REL);
                    foreach (DataRow point in points)
                    {
                        SurveyPoint pnt = new SurveyPoint((SurveyDB.SurveyPointRow)point);
                        ids[pnt.ObjectId] = null;
                    }
                }
				return ids;
			}
		}




		/// <summary>
		/// Returns at once when the group row is Unchanged. Link rows written through
		/// AddReferenceToPoints or RemovePoints were already passed to the updater at that point.
		/// </summary>
		public void Save()
		{


			if (this._pointGroupRow.RowState == DataRowState.Unchanged)
				return;


			long objectId = -1;
            // A Deleted row's Current values cannot be read, so its id comes from the Original
            // version.
            if (this._pointGroupRow.RowState == DataRowState.Deleted)
                objectId = (long)this._pointGroupRow[SurveyDataAccess.OBJECT_ID_COL_NAME, DataRowVersion.Original];
			else
                objectId = (long)this._pointGroupRow[SurveyDataAccess.OBJECT_ID_COL_NAME, DataRowVersion.Current];

			DataSet dataSet = this._pointGroupRow.Table.DataSet;
			object val = dataSet.ExtendedProperties[SurveyDataAccess.DS_KEY_NAME];
			// The group row is saved before its link rows, and the link rows are still selected by
			// the group id read above.
			if (val is SurveyUpdateManager)
                ((SurveyUpdateManager)val).SaveRow(this._pointGroupRow);

			DataTable table = dataSet.Tables[POINTGROUPLIST_NAME];
			string filter = string.Format(GROUPID_NAME + "={0:d}", objectId);
			DataRow[] rows = table.Select(filter);
			foreach (DataRow row in rows)
			{
				// Unchanged link rows are skipped.
				if (row.RowState != DataRowState.Unchanged && val is SurveyUpdateManager)
					((SurveyUpdateManager)val).SaveRow(row);
			}
		}

		/// <summary>
		/// Stores value in the row's single ExtendedProperties column through the private setter,
		/// so an Unchanged row stays Unchanged.
		/// </summary>
		public void SetExtendedProperty(string name,object value)
		{
			ExtendedProperties = value;
		}

		public object GetExtendedProperty(string name)
		{
			// Returns null for a DBNull cell instead of returning DBNull.Value to the caller.
			if (IsNull("ExtendedProperties"))
				return null;
			return ExtendedProperties;
		}
        #endregion



	}

	#endregion
}
