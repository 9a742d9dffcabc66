/*
 * Holds a serializable snapshot of one position finder entry's settings. The document id, entry
 * id, name and GUI type are fixed by the constructor. The per-slot values (titles, input columns,
 * select statements, geometry flags, input types and not-found messages) stay at their defaults
 * until set through the setters. In the document, WebPageSearchLogic.PositionFinderEntryMeta
 * builds it by copying each value from a PositionFinderEntry. The computed read-only properties
 * read those stored values on every call, so they always reflect the last assignments.
 */
namespace Renritor.Web.App.Positionfinder
{
	using System;
	using Renritor.Data;

    /// <summary>
    /// Metainformation class for a Positionfinder Entry
    /// </summary>
    [Serializable]
    public class TBPositionFinderMeta
    {
        /// <summary>
        /// Keeps the id string exactly as the caller passed it; PositionFinderEntryMeta forwards
        /// its argument unchanged, so this is not a normalized Guid string.
        /// </summary>
        private string _documentID;
        private long _id;
        private string _name;
        /// <summary>
        /// Has no setter, so the GUI type can change only by building a new instance.
        /// </summary>
        private Renritor.Data.PositionFinderEntry.GUITypeEnum _GUIType;

        /// <summary>
        /// Each slot field below stays null, false or default(InputType) until assigned.
        /// PositionFinderEntryMeta assigns every one of them.
        /// </summary>
        private string _TableName;
        private string _StatementTitle1;
        private string _StatementTitle2;
        private string _StatementTitle3;
        private string _StatementTitle4;
        /// <summary>
        /// Titles and input columns have a fifth slot, while select statements, geometry flags,
        /// input types and not-found messages stop at four.
        /// </summary>
        private string _StatementTitle5;
        private string _InputColumn1;
        private string _InputColumn2;
        private string _InputColumn3;
        private string _InputColumn4;
        private string _InputColumn5;
        /// <summary>
        /// These are copies only. The search methods in WebPageSearchLogic re-fetch the
        /// PositionFinderEntry and never read these fields, so changing them here does not alter
        /// any search.
        /// </summary>
        private string _SelectStatement1;
        private string _SelectStatement2;
        private string _SelectStatement3;
        private string _SelectStatement4;
        /// <summary>
        /// PositionFinderEntryMeta sets each flag to whether the entry's matching GeometryStatement
        /// is non-null; the statement text itself is not kept.
        /// </summary>
        private bool _GeometryFid1;
        private bool _GeometryFid2;
        private bool _GeometryFid3;
        private bool _GeometryFid4;
        /// <summary>
        /// A slot that is never assigned holds the enum's zero value, and the textbox flags further
        /// down compare against that value.
        /// </summary>
        private Renritor.Data.PositionFinderEntry.InputType _InputType1;
        private Renritor.Data.PositionFinderEntry.InputType _InputType2;
        private Renritor.Data.PositionFinderEntry.InputType _InputType3;
        private Renritor.Data.PositionFinderEntry.InputType _InputType4;
        private string _NotFoundMsg1;
        private string _NotFoundMsg2;
        private string _NotFoundMsg3;
        private string _NotFoundMsg4;

        /// <summary>
        /// Constructor with parameters: TBDocumentId, PositionFinderEntryId, Name, GUIType
        /// </summary>
        /// <param name="DocumentID">String with the Document Identifier</param>
        /// <param name="PositionFinderEntryID">id of a PositionFinderEntry</param>
        /// <param name="PositionFinderEntryName">name of a PositionFinderEntry</param>
        /// <param name="GUIType">GUIType</param>
        public TBPositionFinderMeta(string DocumentID, long PositionFinderEntryID, string PositionFinderEntryName,
            Renritor.Data.PositionFinderEntry.GUITypeEnum GUIType)
        {
            // Stores the arguments without checks, so a null id or name is accepted here and shows
            // up later through the getters.
            this._documentID = DocumentID;
            this._id = PositionFinderEntryID;
            this._name = PositionFinderEntryName;
            this._GUIType = GUIType;
        }

        public string DocumentID
        {
            get { return this._documentID; }
        }

        public long PositionFinderEntryID
        {
            get { return this._id; }
        }

        public string PositionFinderEntryName
        {
            get { return this._name; }
        }

        public Renritor.Data.PositionFinderEntry.GUITypeEnum GUIType
        {
            get { return this._GUIType; }
        }

        /// <summary>
        /// Counts only StatementTitle1 to StatementTitle4; StatementTitle5 never adds to the total.
        /// </summary>
        public int NumberOfSequentialSearches
        {
            get
            {
                // Each slot is tested on its own, with no requirement that the slots be filled in
                // order. For example, titles 1 and 3 set with 2 and 4 null gives a count of 2 even
                // though slot 2 is empty.
                int count = 0;
                // The test is only for null, so an empty-string title still counts as a search.
                if (this._StatementTitle1 != null) count++;
                if (this._StatementTitle2 != null) count++;
                if (this._StatementTitle3 != null) count++;
                if (this._StatementTitle4 != null) count++;

                return count;
            }
        }

        /// <summary>
        /// Copied from the entry. CheckValidForFlatSearch reads the entry's own TableName, not this
        /// copy.
        /// </summary>
        public string TableName
        {
            get { return this._TableName; }
            set { this._TableName = value; }
        }
        /// <summary>
        /// The null state of each title drives both NumberOfSequentialSearches and the matching
        /// FieldN flag.
        /// </summary>
        public string StatementTitle1
        {
            get { return this._StatementTitle1; }
            set { this._StatementTitle1 = value; }
        }
        public string StatementTitle2
        {
            get { return this._StatementTitle2; }
            set { this._StatementTitle2 = value; }
        }
        public string StatementTitle3
        {
            get { return this._StatementTitle3; }
            set { this._StatementTitle3 = value; }
        }
        public string StatementTitle4
        {
            get { return this._StatementTitle4; }
            set { this._StatementTitle4 = value; }
        }
        public string StatementTitle5
        {
            get { return this._StatementTitle5; }
            set { this._StatementTitle5 = value; }
        }

        public string InputColumn1
        {
            get { return this._InputColumn1; }
            set { this._InputColumn1 = value; }
        }
        public string InputColumn2
        {
            get { return this._InputColumn2; }
            set { this._InputColumn2 = value; }
        }
        public string InputColumn3
        {
            get { return this._InputColumn3; }
            set { this._InputColumn3 = value; }
        }
        public string InputColumn4
        {
            get { return this._InputColumn4; }
            set { this._InputColumn4 = value; }
        }
        public string InputColumn5
        {
            get { return this._InputColumn5; }
            set { this._InputColumn5 = value; }
        }

        public string SelectStatement1
        {
            get { return this._SelectStatement1; }
            set { this._SelectStatement1 = value; }
        }
        public string SelectStatement2
        {
            get { return this._SelectStatement2; }
            set { this._SelectStatement2 = value; }
        }
        public string SelectStatement3
        {
            get { return this._SelectStatement3; }
            set { this._SelectStatement3 = value; }
        }
        public string SelectStatement4
        {
            get { return this._SelectStatement4; }
            set { this._SelectStatement4 = value; }
        }

        public bool GeometryFid1
        {
            get { return this._GeometryFid1; }
            set { this._GeometryFid1 = value; }
        }
        public bool GeometryFid2
        {
            get { return this._GeometryFid2; }
            set { this._GeometryFid2 = value; }
        }
        public bool GeometryFid3
        {
            get { return this._GeometryFid3; }
            set { this._GeometryFid3 = value; }
        }
        public bool GeometryFid4
        {
            get { return this._GeometryFid4; }
            set { this._GeometryFid4 = value; }
        }

        public Renritor.Data.PositionFinderEntry.InputType InputType1
        {
            get { return this._InputType1; }
            set { this._InputType1 = value; }
        }
        public Renritor.Data.PositionFinderEntry.InputType InputType2
        {
            get { return this._InputType2; }
            set { this._InputType2 = value; }
        }
        public Renritor.Data.PositionFinderEntry.InputType InputType3
        {
            get { return this._InputType3; }
            set { this._InputType3 = value; }
        }
        public Renritor.Data.PositionFinderEntry.InputType InputType4
        {
            get { return this._InputType4; }
            set { this._InputType4 = value; }
        }
        public string NotFoundMsg1
        {
            get { return this._NotFoundMsg1; }
            set { this._NotFoundMsg1 = value; }
        }
        public string NotFoundMsg2
        {
            get { return this._NotFoundMsg2; }
            set { this._NotFoundMsg2 = value; }
        }
        public string NotFoundMsg3
        {
            get { return this._NotFoundMsg3; }
            set { this._NotFoundMsg3 = value; }
        }
        public string NotFoundMsg4
        {
            get { return this._NotFoundMsg4; }
            set { this._NotFoundMsg4 = value; }
        }

        /// <summary>
        /// True whenever StatementTitle1 is non-null, including an empty string. It matches title
        /// 1's contribution to NumberOfSequentialSearches.
        /// </summary>
        public bool Field1
        {
            get
            {
                if (this.StatementTitle1 != null)
                    return true;
                else
                    return false;
            }
        }
        public bool Field2
        {
            get
            {
                if (this.StatementTitle2 != null)
                    return true;
                else
                    return false;
            }
        }
        public bool Field3
        {
            get
            {
                if (this.StatementTitle3 != null)
                    return true;
                else
                    return false;
            }
        }
        public bool Field4
        {
            get
            {
                if (this.StatementTitle4 != null)
                    return true;
                else
                    return false;
            }
        }
        /// <summary>
        /// Unlike the count, this flag covers slot 5, so Field5 can be true while
        /// NumberOfSequentialSearches ignores that title.
        /// </summary>
        public bool Field5
        {
            get
            {
                if (this.StatementTitle5 != null)
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// Compares the slot's input type with Textbox. An unassigned slot holds the enum's zero
        /// value, so its result depends on which member that is.
        /// </summary>
        public bool InputTypeTextbox1
        {
            get
            {
                if (this.InputType1 == Renritor.Data.PositionFinderEntry.InputType.Textbox)
                    return true;
                else
                    return false;
            }
        }
        public bool InputTypeTextbox2
        {
            get
            {
                if (this.InputType2 == Renritor.Data.PositionFinderEntry.InputType.Textbox)
                    return true;
                else
                    return false;
            }
        }
        public bool InputTypeTextbox3
        {
            get
            {
                if (this.InputType3 == Renritor.Data.PositionFinderEntry.InputType.Textbox)
                    return true;
                else
                    return false;
            }
        }
        public bool InputTypeTextbox4
        {
            get
            {
                if (this.InputType4 == Renritor.Data.PositionFinderEntry.InputType.Textbox)
                    return true;
                else
                    return false;
            }
        }
        /// <summary>
        /// Same comparison pattern as InputTypeTextbox1, but tested against ContextSensitiveTextbox
        /// on the same InputType1 field.
        /// </summary>
        public bool ACInputTypeTextbox1
        {
            get
            {
                if (this.InputType1 == Renritor.Data.PositionFinderEntry.InputType.ContextSensitiveTextbox)
                    return true;
                else
                    return false;
            }
        }
        public bool ACInputTypeTextbox2
        {
            get
            {
                if (this.InputType2 == Renritor.Data.PositionFinderEntry.InputType.ContextSensitiveTextbox)
                    return true;
                else
                    return false;
            }
        }
        public bool ACInputTypeTextbox3
        {
            get
            {
                if (this.InputType3 == Renritor.Data.PositionFinderEntry.InputType.ContextSensitiveTextbox)
                    return true;
                else
                    return false;
            }
        }
        public bool ACInputTypeTextbox4
        {
            get
            {
                if (this.InputType4 == Renritor.Data.PositionFinderEntry.InputType.ContextSensitiveTextbox)
                    return true;
                else
                    return false;
            }
        }
    }
}
