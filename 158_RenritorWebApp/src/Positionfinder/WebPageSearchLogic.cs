namespace Renritor.Web.App.Positionfinder
{
	using System;
	using System.Collections;
	using Renritor.Forms;
	using Renritor.Forms.Web;
	using Renritor.Data;
	using Renritor.Graphic;

	using Renritor.Map;
	using Renritor.Exception;

	/// <summary>
	/// Page logic for the position finder search.
	/// </summary>
	public class WebPageSearchLogic : PageLogic
	{
		/// <summary>
		/// This function gets a Application as argument, This function should
		/// be called in Page_Init function of every page.
		/// </summary>
		/// <param name="application"></param>
		public WebPageSearchLogic(Renritor.Forms.Application application) : base(application) 
		{
		}

		/// <summary>Returns all Documents and its IDs which have any PositionFinder entries</summary>
		/// <returns>An ArrayList object with Key-Value pairs of Documents</returns>
		public ArrayList DocumentsWithPosFinder 
		{
			get
			{
				try
				{
					ArrayList tbDocumentIds = new ArrayList();
					foreach (Document tbdoc in Application.Documents)
					{
						try
						{
							// A document that is not open yet has no usable connection, so it is
							// opened without windows before its entries are counted.
							if (!tbdoc.IsInitialized)
							{
								//open documents without windows
								Application.Documents.Open(tbdoc.Name, tbdoc.DocumentViews, null, true);
							}
							// Only documents with at least one entry are listed. The value is the
							// document Id as a string, which is the form the other methods parse
							// back with the Guid constructor.
							if (tbdoc.Connection.PositionFinder.Count > 0)
							{
                                tbDocumentIds.Add(new TBDictionaryEntry(tbdoc.Name, tbdoc.Id.ToString()) );
							}
						}
						catch(Exception ex)
						{
							string msg = String.Format(Properties.Resources.WebPageSearchLogicCantGetPositionFinderInDoc, tbdoc.Name,ex.Message);
							// A failure in any single document aborts the whole listing instead of
							// skipping that document.
							throw new Exception(msg,ex);
						}
					}
					return tbDocumentIds;
				}
				catch (Exception ex)
				{
					string msg = String.Format(Properties.Resources.WebPageSearchLogicCantGetDocWithPositionFind, ex.Message);
					throw new Exception(msg,ex);
				}
			}
		}

		/// <summary>
		/// Returns all PositionFinderEntries of a Document in form of Key-Value pairs
		/// </summary>
		/// <param name="TBDocumentId">String with GUID of the Renritor document</param>
		/// <returns>An ArrayList object with Key-Value pairs of Search entries</returns>
		public ArrayList PositionFinderEntries(string TBDocumentId)
		{
			return PositionFinderEntries(TBDocumentId,null);
		}

		/// <summary>
		/// Returns all PositionFinderEntries of a Document in form of Key-Value pairs.
		/// If param "GUITypes" is set, only entries with these GUITypes are returned
		/// </summary>
		/// <param name="TBDocumentId">String with GUID of the Renritor document</param>
		/// <param name="GuiTypes">Array with GUITypes</param>
		/// <returns>An ArrayList object with Key-Value pairs of Search entries</returns>
		public ArrayList PositionFinderEntries(string TBDocumentId, int[] GuiTypes)
		{
            try
            {
                if (TBDocumentId == null) throw new ArgumentNullException(Properties.Resources.WebPageSearchLogicDocumentIsNull);
                Guid docid;
                try
                {
                    // This throws the same ArgumentException type as convertDocumentId. Any string
                    // the Guid constructor rejects ends up here.
                    docid = new Guid(TBDocumentId);
                }
                catch (Exception ex)
                {
                    string msg = String.Format(Properties.Resources.WebPageSearchLogicIsIsNotGuid, ex.Message);
                    throw new ArgumentException(msg);
                }

                ArrayList al = new ArrayList();
                Renritor.Data.Sys.Document doc = Application.Connection.Documents[docid];
                if (doc == null)
                    throw new Exception(String.Format(Properties.Resources.WebPageSearchLogicNoRenritorDoc, docid.ToString()));

                foreach (Renritor.Data.PositionFinderEntry pfe in doc.TBConnection.PositionFinder)
                {
                    try
                    {
                        bool okAdd = false;

                        // A null GuiTypes returns every entry. An empty array returns none,
                        // because nothing can match.
                        if (GuiTypes != null)
                        {
                            int pfeGuiTypeNr = (int)pfe.GuiType;
                            foreach (int GuiType in GuiTypes)
                            {
                                if (GuiType == pfeGuiTypeNr)
                                {
                                    okAdd = true;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            okAdd = true;
                        }
                        if (okAdd)
                        {
                            // The entry ID is returned as a string, and convertPosFindId turns it
                            // back into a long.
                            al.Add(new TBDictionaryEntry(pfe.Name, System.Convert.ToString(pfe.ID)));
                        }
                    }
                    catch (Exception ex)
                    {
                        string msg = String.Format(Properties.Resources.WebPageSearchLogicCantGetPositionFinderInDoc, doc.Name, ex.Message);
                        throw new Exception(msg, ex);
                    }
                }
                return al;
            }
            catch (Exception ex)
            {
                string msg = String.Format(Properties.Resources.WebPageSearchLogicWhileGetPositionFinderEntries, ex.Message);
                throw new Exception(msg, ex);
            }
		}

        /// <summary>
        /// Returns Metainformation about a PositionFinderEntry in form of Key-Value pairs
        /// </summary>
        /// <param name="TBDocumentId">String with GUID of the Renritor document</param>
        /// <param name="PositionFinderEntryId">String with the ID of the PositionFinderEntry</param>
        /// <returns>Metainformation about the PositionFinderEntry in a TBPositionFinderMeta object</returns>
        public TBPositionFinderMeta PositionFinderEntryMeta(string TBDocumentId, string PositionFinderEntryId)
		{
            // An empty or null id throws ArgumentNullException, and a non-numeric id throws
            // ArgumentException, before any document lookup.
            long id = this.convertPosFindId(PositionFinderEntryId);
            return PositionFinderEntryMeta(TBDocumentId, id);
		}

        /// <summary>
        /// Returns Metainformation about a PositionFinderEntry in form of Key-Value pairs
        /// </summary>
        /// <param name="TBDocumentId">String with GUID of the Renritor document</param>
        /// <param name="PositionFinderEntryId">String with the ID of the PositionFinderEntry</param>
        /// <returns>Metainformation about the PositionFinderEntry in a TBPositionFinderMeta object</returns>
        public TBPositionFinderMeta PositionFinderEntryMeta(string TBDocumentId, long PositionFinderEntryId)
        {
            try
            {
                PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);

                TBPositionFinderMeta meta = new TBPositionFinderMeta(
                    TBDocumentId, pfe.ID, pfe.Name, pfe.GuiType);

                // Slot 5 has only a title and an input column. Select, geometry, input type and
                // not-found message stop at slot 4.
                meta.TableName = pfe.TableName;

                meta.StatementTitle1 = pfe.StatementTitle1;
                meta.StatementTitle2 = pfe.StatementTitle2;
                meta.StatementTitle3 = pfe.StatementTitle3;
                meta.StatementTitle4 = pfe.StatementTitle4;
                meta.StatementTitle5 = pfe.StatementTitle5;

                meta.InputColumn1 = pfe.InputColumn1;
                meta.InputColumn2 = pfe.InputColumn2;
                meta.InputColumn3 = pfe.InputColumn3;
                meta.InputColumn4 = pfe.InputColumn4;
                meta.InputColumn5 = pfe.InputColumn5;

                meta.SelectStatement1 = pfe.SelectStatement1;
                meta.SelectStatement2 = pfe.SelectStatement2;
                meta.SelectStatement3 = pfe.SelectStatement3;
                meta.SelectStatement4 = pfe.SelectStatement4;

                // Only the presence of a geometry statement is passed on, not its text, so the
                // client learns which steps can return features to highlight.
                meta.GeometryFid1 = pfe.GeometryStatement1 != null;
                meta.GeometryFid2 = pfe.GeometryStatement2 != null;
                meta.GeometryFid3 = pfe.GeometryStatement3 != null;
                meta.GeometryFid4 = pfe.GeometryStatement4 != null;

                meta.InputType1 = pfe.InputType1;
                meta.InputType2 = pfe.InputType2;
                meta.InputType3 = pfe.InputType3;
                meta.InputType4 = pfe.InputType4;

                meta.NotFoundMsg1 = pfe.NotFoundMsg1;
                meta.NotFoundMsg2 = pfe.NotFoundMsg2;
                meta.NotFoundMsg3 = pfe.NotFoundMsg3;
                meta.NotFoundMsg4 = pfe.NotFoundMsg4;

                return meta;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(
                    Properties.Resources.WebPageSearchLogicWhileGetPositionFinderMeta,
                    TBDocumentId, PositionFinderEntryId, ex.Message), ex);
            }

        }

        /// <summary>
        /// Executes a sequential search (1 to 4)
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">String with the Position Finder Entry Identifier</param>
        /// <param name="fieldNumber">Integer with the Number of the Search (1 to 4)</param>
        /// <param name="parameters">ArrayList of Parameters for the Select Statement</param>
        /// <param name="errorMsg">string reference for errormessages</param>
        /// <returns></returns>
        public ArrayList PfeExecuteSearch(string TBDocumentId, long PositionFinderEntryId, int fieldNumber,
            ArrayList parameters, ref string errorMsg)
        {
            try
            {
                PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);
                return pfe.ExecuteSequentialSearch(fieldNumber, (string[])parameters.ToArray(typeof(string)));
            }
            catch (TBException ex)
            {
                // Only a failure raised by the sequential search itself becomes a user message
                // with the failing SQL, and the method returns null. Any other TBException is
                // wrapped and rethrown. Callers must treat null as "see errorMsg". A
                // non-TBException passes through unwrapped.
                if (ex.Caller == TBExceptionCaller.TBPositionFinderEntry_ExecuteSequentialSearch)
                {
                    errorMsg = String.Format(Properties.Resources.WebPageSearchLogicInvalidSqlStat, ex.CommandText, ex.Message);
                    return null;
                }
                else
                {
                    string msg = String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderExecuteSearch,
                        TBDocumentId, PositionFinderEntryId, ex.Message);
                    throw new Exception(msg, ex);
                }
            }
        }

        /// <summary>
        /// Gets the FIDs of a sequential search (1 to 4)
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">String with the Position Finder Entry Identifier</param>
        /// <param name="searchNumber">Integer with the Number of the Search (1 to 4)</param>
        /// <param name="parameters">ArrayList of Parameters for the Select Statement</param>
        /// <param name="errorMsg">string reference for errormessages</param>
        /// <returns></returns>
        public long[] GetSequentialFid(string TBDocumentId, long PositionFinderEntryId, int searchNumber,
            ArrayList parameters, ref string errorMsg)
        {
            try
            {
                PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);
                return pfe.GetSequentialFeatureId(searchNumber, (string[])parameters.ToArray(typeof(string)));
            }
            catch (TBException ex)
            {
                // This is the same split as PfeExecuteSearch: a SQL failure in the sequential
                // search yields null and errorMsg, and other TBExceptions are rethrown.
                if (ex.Caller == TBExceptionCaller.TBPositionFinderEntry_ExecuteSequentialSearch)
                {
                    errorMsg = String.Format(Properties.Resources.WebPageSearchLogicInvalidSqlStat, ex.CommandText, ex.Message);
                    return null;
                }
                else
                {
                    string msg = String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderExecuteSearch,
                        TBDocumentId, PositionFinderEntryId, ex.Message);
                    throw new Exception(msg, ex);
                }
            }
        }

        /// <summary>
        /// Executes a textbox search (1 to 4)
        /// </summary>
        /// <remarks>
        /// 1.) Check if the input contains a wildcard for like. If not, the Search with '=' comparison is executed.
        /// 2.) If there is no result, the search is executed with a "like" comparison
        /// </remarks>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">String with the Position Finder Entry Identifier</param>
        /// <param name="fieldNumber">Integer with the Number of the Search (1 to 4)</param>
        /// <param name="parameters">ArrayList of Parameters for the Select Statement</param>
        /// <param name="likeresult">A result array for a textbox search with a "like" comparison</param>
        /// <param name="errorMsg">String reference for errormessages</param>
        /// <returns></returns>
        public ArrayList PfeExecuteSearchTextbox(string TBDocumentId, long PositionFinderEntryId, int fieldNumber, ArrayList parameters, ref ArrayList likeresult, ref string errorMsg)
        {
            try
            {
                // This starts as an empty list so the Count test below works even when the exact
                // search is skipped.
                ArrayList libresult = new ArrayList(4);
                PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);

                // fieldNumber is one-based (1 to 4), so the caller's parameter list must have at
                // least fieldNumber items, or the indexer throws.
                string param1 = (string)parameters[ fieldNumber-1 ];

                param1 = Positionfinder.PrepareSQLStat.SQLEncodeLikeSimple(param1);

                // set back
                parameters[fieldNumber - 1] = param1;

                // The test uses the encoded value, so a "%" typed by the user (or produced by the
                // encoding) skips the exact search and goes straight to the LIKE search below;
                // libresult then stays empty.
                if (param1.IndexOf("%") < 0)
                {
                    // No search with LIKE, execute search with "="
                    libresult = pfe.ExecuteSequentialSearch(fieldNumber, (string[])parameters.ToArray(typeof(string)));
                }

                // The LIKE search runs only when the exact search found nothing. Its rows go to
                // likeresult, not to the returned list, so the caller must check both. An empty
                // return with a filled likeresult means "no exact match, but similar ones".
                if (libresult.Count == 0)
                {
                    string param = (string)parameters[fieldNumber - 1];
                    // Inputs longer than five characters match anywhere in the value. Shorter ones
                    // match only as a prefix, to keep the result small. For example, "Main Street"
                    // becomes "%Main Street%", and "Main" becomes "Main%".
                    if (param.Length > 5)
                        param = "%" + param + "%";
                    else
                        param = param + "%";

                    // This writes the wildcard pattern back into the caller's list, so after the
                    // call the parameters hold the LIKE form and not the typed text.
                    parameters[fieldNumber - 1] = param;
                    likeresult = pfe.ExecuteSequentialSearch(fieldNumber, (string[])parameters.ToArray(typeof(string)));
                }

                return libresult;
            }
            catch (TBException ex)
            {
                // A SQL failure in either the exact search or the LIKE search lands here. The
                // caller gets null, and errorMsg is set.
                if (ex.Caller == TBExceptionCaller.TBPositionFinderEntry_ExecuteSequentialSearch)
                {
                    errorMsg = String.Format(Properties.Resources.WebPageSearchLogicInvalidSqlStat, ex.CommandText, ex.Message);
                    return null;
                }
                else
                {
                    string msg = String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderPfeExe,
                        TBDocumentId, PositionFinderEntryId, ex.Message);
                    throw new Exception(msg, ex);
                }
            }
        }

        /// <summary>
        /// Executes a flat search
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">String with the Position Finder Entry Identifier</param>
        /// <param name="parameters">ArrayList of Parameters for the Select Statement</param>
        /// <param name="ErrorMsg">String reference for error messages</param>
        /// <returns></returns>
        public ArrayList PfeExecuteFlatSearch(string TBDocumentId, long PositionFinderEntryId, string[] parameters, ref string ErrorMsg)
        {
            try
            {
                PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);
                return pfe.ExecuteFlatSearch(parameters);
            }
            catch (TBException ex)
            {
                // This matches on the sequential search caller tag. Only flat search failures
                // reported under that tag become errorMsg with a null return; anything else is
                // wrapped and rethrown.
                if (ex.Caller == TBExceptionCaller.TBPositionFinderEntry_ExecuteSequentialSearch)
                {
                    ErrorMsg = String.Format(Properties.Resources.WebPageSearchLogicInvalidSqlStat, ex.CommandText, ex.Message);
                    return null;
                }
                else
                {
                    string msg = String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderExecuteFlatSearch,
                        TBDocumentId, PositionFinderEntryId, ex.Message);
                    throw new Exception(msg, ex);
                }
            }
        }

        /// <summary>
        /// Executes a plugin search
        /// </summary>
        /// <remarks>Loads the Plugin assembly for the search. Creates an Instance of the IPlugIn interface from the assembly
        /// and returns the Geometry with the GetGeometry method.</remarks>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">String with the Position Finder Entry Identifier</param>
        /// <param name="workingDirectory">Working directory in which the assembly is  located</param>
        /// <param name="parameters">ArrayList of Parameters for plugin search</param>
        /// <returns>Geometry which the plugin returns.</returns>
        public Geometry PfeExecutePluginSearch(string TBDocumentId, long PositionFinderEntryId, string workingDirectory, ArrayList parameters)
        {
            PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);
            // The path is plain concatenation, so workingDirectory must end with a path separator.
            System.Reflection.Assembly ass = System.Reflection.Assembly.LoadFrom(workingDirectory + pfe.AssemblyName);
            string t = pfe.Namespace + "." + pfe.ClassName;
            // This lookup is case-insensitive and throws if the type is missing, so a wrong
            // Namespace or ClassName fails here rather than returning null.
            System.Type type = ass.GetType(t, true, true);

            // A type that does not implement IPlugIn leaves provider null, and the method then
            // returns null instead of throwing.
            Renritor.FeatureSearch.IPlugIn provider = Activator.CreateInstance(type) as Renritor.FeatureSearch.IPlugIn;
            if (provider != null)
            {
                return provider.GetGeometry((string[])parameters.ToArray(typeof(string)));
            }

            return null;
        }

        /// <summary>
        /// Returns the input values for the plugin search
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">String with the Position Finder Entry Identifier</param>
        /// <param name="workingDirectory">Working directory in which the assembly is  located</param>
        /// <param name="typeName">Assembly typename as string</param>
        /// <param name="assemblyFileName">Assembly filename as string</param>
        public void PfeGetPluginSearchParams(string TBDocumentId, long PositionFinderEntryId, string workingDirectory, out string typeName, out string assemblyFileName)
        {
            PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);

            // This is built exactly like PfeExecutePluginSearch, so the client can load the same
            // type itself.
            assemblyFileName = workingDirectory + pfe.AssemblyName;
            typeName = pfe.Namespace + "." + pfe.ClassName;
        }

        /// <summary>
        /// This function highlights the given features in the map of the document.
        /// If all features can be marked, they are also marked as points.
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="FIDs">Array with the FIDs</param>
        /// <param name="zoomGoto">boolean if it should ZoomGoto directly</param>
        public void MapHighlightFeatures(string TBDocumentId, long[] FIDs, bool zoomGoto)
        {
            try
            {
                Guid tbDocumentId = this.convertDocumentId(TBDocumentId);
                Renritor.Data.Sys.Document doc = Application.Connection.Documents[tbDocumentId];
                if (doc == null)
                    throw new Exception(String.Format(Properties.Resources.WebPageSearchLogicNoRenritorDoc, tbDocumentId.ToString()));

                // The highlight draws polygons and points for every feature. Points are marked
                // afterwards only when every feature class in the list is a point or polygon
                // class.
                FeatureList fl = new FeatureList(doc.TBConnection, FIDs,false); 

                Renritor.Forms.Document currentForm = Application.Documents[doc.Name];
                MapLogic map = currentForm.Map;

                map.HighlightFeatures(fl, MapLogic.HighlightModes.PolygonAndPoint,zoomGoto);
                if (checkFeatureList(fl, doc))
                {
                    // An empty symbol name is passed to MarkPoints as it stands.
                    string symname = "";
                    map.MarkPoints(fl, symname);
                }
            }
            catch (Exception ex)
            {
                string msg = String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderMapHighlightFeatures, 
                    TBDocumentId, ex.Message);
                throw new Exception(msg, ex);
            }
        }

        /// <summary>
        /// This Method unmarks all markers in the mapView, belonging to a document
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        public void UnmarkPoints(string TBDocumentId)
        {
            try
            {
                Guid tbDocumentId = this.convertDocumentId(TBDocumentId);
                Renritor.Data.Sys.Document doc = Application.Connection.Documents[tbDocumentId];
                if (doc == null)
                    throw new Exception(String.Format(Properties.Resources.WebPageSearchLogicTest, tbDocumentId.ToString()));

                Renritor.Forms.Document currentForm = Application.Documents[doc.Name];
                MapLogic map = currentForm.Map;
                map.UnmarkPoints();
            }
            catch (Exception ex)
            {
                string msg = String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderUnmark, 
                    TBDocumentId, ex.Message);
                throw new Exception(msg, ex);
            }
        }

        /// <summary>
        /// Proof if selected Position Finder is compatible with FlatSearch
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">String with the Position Finder Entry Identifier</param>
        /// <param name="errorMsg">String reference for error messages</param>
        /// <returns></returns>
        public bool CheckValidForFlatSearch(string TBDocumentId,long PositionFinderEntryId, ref string errorMsg)
        {
            PositionFinderEntry pfe = this.getPositionFinderEntry(TBDocumentId, PositionFinderEntryId);
            Guid id = new Guid(TBDocumentId);
            Renritor.Data.Sys.Document doc = Application.Connection.Documents[id];
            TBConnection tbConnection = doc.TBConnection;

            // These checks run in order and stop at the first failure, so errorMsg always names a
            // single missing setting.
            if (String.IsNullOrEmpty(pfe.PrimaryKeyColumn))
            {
                errorMsg = Properties.Resources.WebPageSearchLogicPrimaryKeyShouldSet;
                return false;
            }

            if (String.IsNullOrEmpty(pfe.GeometryColumn))
            {
                errorMsg = Properties.Resources.WebPageSearchLogicGeometryShouldSet;
                return false;
            }

            if (pfe.InputColumn1 == null || pfe.InputColumn1.Trim().Length == 0)
            {
                errorMsg = Properties.Resources.WebPageSearchLogicAttribute1ShouldSet;
                return false;
            }

            DBTable table = null;
            Renritor.Data.Attributes attribs = null;
            // Table and column checks run only for a single plain table name. Names that contain a
            // comma or a space, such as joins, aliases or lists, pass without checks.
            if ((pfe.TableName.IndexOf(",") == -1) && (pfe.TableName.Trim().Split(' ').Length == 1))
            {
                table = new DBTable(tbConnection, pfe.TableName);
                if (!table.Exists())
                {
                    errorMsg = String.Format(Properties.Resources.WebPageSearchLogicTheTableDoesnotExist,pfe.TableName);
                    return false;
                }
                attribs = table.Attributes;
                // A qualified primary key name (one containing a dot) is not compared against the
                // table. An unqualified name must equal the table's key exactly, and the
                // comparison is case-sensitive.
                if (pfe.PrimaryKeyColumn.IndexOf(".") == -1)
                {
                    if (attribs.PrimaryKey == null || String.Compare(attribs.PrimaryKey.Name, pfe.PrimaryKeyColumn) != 0)
                    {
                        errorMsg = Properties.Resources.WebPageSearchLgoicTheKeyAttributeIsnotSet;
                        return false;
                    }
                }

                // A qualified geometry column is accepted without checks. An unqualified one must
                // exist on the table and have the Geometry type.
                if (pfe.GeometryColumn.IndexOf(".") == -1)
                {
                    if (pfe.GeometryColumn == null 
                        || attribs[pfe.GeometryColumn] == null 
                        || attribs[pfe.GeometryColumn].Type != DataType.Geometry)
                    {
                        errorMsg = Properties.Resources.WebPageSearchLogicTheGeometryAttribute;
                        return false;
                    }
                }

            }
            return true;
        }

        /// <summary>
        /// Checks if all features in the FeatureList belong to feature classes that can be marked
        /// </summary>
        /// <param name="featureList">FeatureList object</param>
        /// <param name="doc">Document object</param>
        /// <returns></returns>
        private bool checkFeatureList(FeatureList featureList, Renritor.Data.Sys.Document doc)
        {
            try
            {
                // Sorting groups features by class, so each class is looked up once. A class is
                // checked again only when the TID changes from the previous one.
                featureList.Sort(false);
                long[] featureClassIds = featureList.TIDs;
                long currTID = -1;
                for (int i = 0, count = featureClassIds.Length; i < count; i++)
                {
                    long newTId = featureClassIds[i];
                    if (newTId != currTID)
                    {
                        currTID = newTId;
                        FeatureClass fc = doc.TBConnection.FeatureClasses[featureClassIds[i]];

                        switch (fc.Type)
                        {
                            // A single line feature makes the whole list unmarkable.
                            case FeatureClassType.Line:
                            case FeatureClassType.LineDatabase:
                                //no handling of such FIDs in client
                                return false;
                            case FeatureClassType.Point:
                            case FeatureClassType.PointDatabase:
                                break;
                            case FeatureClassType.Polygon:
                                break;
                            // Every class type not listed here also rejects the whole list.
                            default:
                                return false;
                        }
                    }
                }

                // An empty list returns true.
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception(
                    String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderCheckFeatureList, 
                        doc.ID, ex.Message), ex);
            }
        }

        /// <summary>
        /// This function is a wrapper to the PositionFinder mapZoomGoto function. It converts a unique documentid
        /// into a tbDocumentId to check if the given document could be found
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="LowerLeft">Point with the coordinates of the lower left point</param>
        /// <param name="UpperRight">Point with the coordinates of the upper right point</param>
        public void MapZoomGoTo(string TBDocumentId, Point LowerLeft, Point UpperRight)
        {
            try
            {
                Guid tbDocumentId = this.convertDocumentId(TBDocumentId);
                Renritor.Data.Sys.Document doc = Application.Connection.Documents[tbDocumentId];
                if (doc == null)
                    throw new Exception(String.Format(Properties.Resources.WebPageSearchLogicNoRenritorDoc, tbDocumentId.ToString()));

                Renritor.Forms.Document currentForm = Application.Documents[doc.Name];
                MapLogic map = currentForm.Map;
                map.ZoomGoTo(LowerLeft, UpperRight);
            }
            catch (Exception ex)
            {
                string msg = String.Format(Properties.Resources.WebPageSearchLogicWhilePositionFinderMapZoomGoto, 
                    TBDocumentId, ex.Message);
                throw new Exception(msg, ex);
            }
        }

        /// <summary>
        /// This function is a wrapper to the PositionFinder mapZoomGoto function. It converts a unique documentid
        /// into a tbDocumentId to check if the given document could be found
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="x1">double with x-coordinate of the lower left point</param>
        /// <param name="y1">double with y-coordinate of the lower left point</param>
        /// <param name="x2">double with x-coordinate of the upper right point</param>
        /// <param name="y2">double with y-coordinate of the upper right point</param>
        public void MapZoomGoTo(string TBDocumentId, double x1, double y1, double x2, double y2)
        {
            Point LowerLeft = new Point(x1, y1);
            Point UpperRight = new Point(x2, y2);
            this.MapZoomGoTo(TBDocumentId, LowerLeft, UpperRight);
        }

        /// <summary>
        /// Retrieve the database-username
        /// </summary>
        /// <param name="tbDocumentId">String with the Document Identifier</param>
        /// <returns></returns>
        [Obsolete("Use GetDocumentConnectionIdentifier",false)]
        public string GetDocumentUsername(string tbDocumentId)
        {
            Renritor.Data.Sys.Document document = this.GetDocument(tbDocumentId);

            if (document == null)
            {
                return String.Empty;
            }
            else
            { 
                return document.UserName;
            }
        }

        /// <summary>
        /// Retrieve the database-password
        /// </summary>
        /// <param name="tbDocumentId">String with the Document Identifier</param>
        /// <returns></returns>
        [Obsolete("Use GetDocumentConnectionIdentifier", false)]
        public string GetDocumentPassword(string tbDocumentId)
        {
            Renritor.Data.Sys.Document document = this.GetDocument(tbDocumentId);
            if (document == null)
            {
                return String.Empty;
            }
            return document.Password;
        }

        /// <summary>
        /// Retrieve the database-connectionidentifier
        /// </summary>
        /// <param name="tbDocumentId">String with the Document Identifier</param>
        /// <returns></returns>
        public Renritor.Data.Provider.ConnectionIdentifier GetDocumentConnectionIdentifier(string tbDocumentId)
        {
            Renritor.Data.Sys.Document document = this.GetDocument(tbDocumentId);
            if (document == null)
            {
                return null;
            }
            return document.ConnectionIdentifier;
        }

        /// <summary>
        /// Retrieve the database-servicename
        /// </summary>
        /// <param name="tbDocumentId">String with the Document Identifier</param>
        /// <returns></returns>
        public string GetDocumentServicename(string tbDocumentId)
        {
            Renritor.Data.Sys.Document document = this.GetDocument(tbDocumentId);
            
            if (document == null)
            {
                return String.Empty;
            }
            // The cast fails for any connection whose identifier is not an Oracle one.
            Renritor.Data.Provider.ConnectionIdentifier.Oracle con2 = (Renritor.Data.Provider.ConnectionIdentifier.Oracle)document.TBConnection.Identifier;
            return con2.ServiceName;
        }

        /// <summary>
        /// This function checks if the given Document is valid. Validation success if the
        /// document could be found
        /// </summary>
        /// <param name="tbDocumentId">String with the Document Identifier</param>
        /// <returns></returns>
        public Renritor.Data.Sys.Document GetDocument(string tbDocumentId)
        {
            //Converting the document fails -> raise/throw exception
            Guid tbDocumentIdaGuid = this.convertDocumentId(tbDocumentId);

            //Retrieves the document by id
            Renritor.Data.Sys.Document tbDocument = this.Application.Connection.Documents[tbDocumentIdaGuid];

            //if no Document could be found return null
            if (tbDocument == null)
            {
                return null;
            }
            return tbDocument;
        }

        /// <summary>
        /// Gets a PositionFinderEntry object
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryId">Id of the PositionFinderEntry</param>
        /// <returns></returns>
        private PositionFinderEntry getPositionFinderEntry(string TBDocumentId, long PositionFinderEntryId)
        {
            // The id is parsed before any lookup. A missing document and a missing entry each
            // throw with both ids in the message.
            Guid tbDocumentId = this.convertDocumentId(TBDocumentId);
            long tbPositionFinderEntryId = PositionFinderEntryId;

            Renritor.Data.Sys.Document doc = Application.Connection.Documents[tbDocumentId];
            if (doc == null)
                throw new Exception(String.Format(Properties.Resources.WebPageSearchLogicNoRenritorDoc, tbDocumentId.ToString()));
            PositionFinderEntry pfe = doc.TBConnection.PositionFinder[tbPositionFinderEntryId];
            if (pfe == null)
                throw new Exception(String.Format(Properties.Resources.WebPageSearchLogicNoPositionFinderEntryFound, tbDocumentId.ToString(), Convert.ToString(tbPositionFinderEntryId)));
            return pfe;
        }

        /// <summary>
        /// Convert the given GUID string to a real systemGuid
        /// </summary>
        /// <param name="TBDocumentId">String with the Document Identifier</param>
        /// <returns></returns>
        private Guid convertDocumentId(string TBDocumentId)
        {
            if (TBDocumentId == null) 
                throw new ArgumentNullException(Properties.Resources.WebPageSearchLogicDocumentIsNull);
            try
            {
                return new Guid(TBDocumentId);
            }
            catch (Exception ex)
            {
                // The format gets the id and the message as arguments, so the resource string
                // decides which of them it shows.
                string msg = String.Format(Properties.Resources.WebPageSearchLogicIsIsNotGuid, TBDocumentId, ex.Message);
                throw new ArgumentException(msg, ex);
            }

        }

        private long convertPosFindId(string PositionFinderEntryId)
        {
            // An empty string is rejected the same way as null, before Convert.ToInt64 can fail on
            // it.
            if (PositionFinderEntryId == null || PositionFinderEntryId == String.Empty) 
                throw new ArgumentNullException(Properties.Resources.WebPageSearchLogicDocumentIsNull);
            try
            {
                return Convert.ToInt64(PositionFinderEntryId);
            }
            catch (Exception ex)
            {
                throw new ArgumentException(
                    String.Format(Properties.Resources.WebPageSearchLogicIdIsNotCorrect, ex.Message), ex);
            }
        }


    }
}
