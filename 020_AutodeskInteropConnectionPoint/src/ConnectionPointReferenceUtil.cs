using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;

namespace Autodesk.Interop.ConnectionPoint
{
    /// <summary>
    /// Wraps one block reference and reads or writes the marker data held in its extended data as
    /// name/value string pairs. Properties that write data need the reference open for write.
    /// </summary>
    public class ConnectionPointReferenceUtil
    {
        // name of keys in dictionary whose element type is <string, string>
        // keys are...
        internal static string strRegApp = "RegAppName";          // RegApp
        /// <summary>
        /// These key names are written into drawings and XML files; renaming one makes existing
        /// markers fail IsValid or lose the field.
        /// </summary>
        internal static string strGuid = "GUID";                  // GUID
        internal static string strAttachedTo = "DWG Handle";      // Handle
        internal static string strLocation = "Location";          // Location
        internal static string strDirection = "Direction";        // Direction

        /// <summary>
        /// Block reference of a connection point data extension.
        /// </summary>
        protected BlockReference m_blkRef;

        /// <summary>
        /// Hidden so every instance always wraps a block reference.
        /// </summary>
        private ConnectionPointReferenceUtil(){
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <remarks>
        /// This constructor associates the block reference with a connection point data extension.
        /// </remarks>
        /// <param name="blkRef">
        /// Block reference of a connection point data extension.
        /// </param>
        public ConnectionPointReferenceUtil(BlockReference blkRef){
            m_blkRef = blkRef;
        }

        /// <summary>
        /// Validates whether a block reference is a connection point.
        /// </summary>
        /// <remarks>
        /// The property "IsValid" will return true if all of the following conditions are true.
        /// 1. The block reference is a block reference to JALRANIX_CONNECTION_POINT.
        /// 2. The block reference has connection point data extension which has the match RegApp
        ///    name as block reference to JALRANIX_CONNECTION_POINT.
        /// 3. The connection point data extension has a GUID for programmatic connection.
        /// 4. The connection point daEta extension has a handle to attached entity.
        /// </remarks>
        /// <value>
        /// True or false
        /// </value>
        public bool IsValid {
            get {
                // check whether it is a block refference
                try {
                    // Any failure, such as a null or non-database reference or malformed extended
                    // data, is caught below and reported as false rather than thrown.
                    Database dwg = m_blkRef.Database;
                    using (Transaction tr = dwg.TransactionManager.StartTransaction()) {
                        ObjectId objId = m_blkRef.BlockTableRecord;
                        BlockTableRecord blkTblRec = (BlockTableRecord)tr.GetObject(objId, OpenMode.ForRead);
                        // A substring match, so any block whose name contains BlockName passes
                        // this check.
                        if (blkTblRec.Name.Contains(ConnectionPointManager.BlockName) == false) {
                            return false;
                        }
                        tr.Commit();
                    }

                    // check whether it has valid xdata. (at least, check names of data fields)
                    Dictionary<string,string> dict = this.GetProperties();
                    // Both the GUID and the attached handle must be present; their values are not
                    // parsed here, so a malformed GUID still counts as valid.
                    if (dict.ContainsKey(ConnectionPointReferenceUtil.strGuid) == false ||
                        dict.ContainsKey(ConnectionPointReferenceUtil.strAttachedTo) == false ){
                            return false;
                    }

                } catch (System.Exception ) {
                    return false;
                }

                
                // it is a connection point.
                return true;
            }
        }

        /// <summary>
        /// Provides access to a block reference object of a connection point.
        /// </summary>
        /// <value>
        /// Block reference to which a connection point data extension is attached.
        /// </value>
        public BlockReference BlockReference {
            get {
                return m_blkRef;
            }
        }

        /// <summary>
        /// Provides access to  a position of a connection point.
        /// </summary>
        /// <value>
        /// Position of a block reference to which a connection point data extension is attached.
        /// </value>
        public Point3d Position {
            get {
                return m_blkRef.Position;
            }
            set {
                m_blkRef.Position = value;
            }
        }

        /// <summary>
        /// Provides access to  a direction of a connection point.
        /// </summary>
        /// <value>
        /// Nomal vector of a block reference to which a connection point data extension is attached.
        /// </value>
        public Vector3d Direction {
            get {
                return m_blkRef.Normal;
            }
            set {
                m_blkRef.Normal = value;
            }
        }

        /// <summary>
        /// Provides access to a block name of a block reference.
        /// </summary>
        /// <value>
        /// A block name of a block reference to which a connection point data extension is attached.
        /// </value>
        public string Name {
            get {
                string name = string.Empty;
                Database dwg = m_blkRef.Database;
                using(Transaction tr = dwg.TransactionManager.StartTransaction()){
                    BlockTableRecord blkTblRec = (BlockTableRecord)tr.GetObject(m_blkRef.BlockTableRecord, OpenMode.ForRead);
                    name = blkTblRec.Name;
                    tr.Commit();
                }

                return name;
            }
        }

        /// <summary>
        /// Provides access to a GUID for programmatic connection point.
        /// </summary>
        /// <value>
        /// GUID for programmatic connection point.
        /// </value>
        public Guid Guid {
            get {
                string s = this.GetProperty(ConnectionPointReferenceUtil.strGuid);
                // Throws if the GUID field is missing or its text is not a GUID.
                return new Guid(s);
            }
            set {
                this.SetProperty(ConnectionPointReferenceUtil.strGuid, value.ToString());
            }
        }

        /// <summary>
        /// Provides access to a handle to attached entity.
        /// </summary>
        /// <value>
        /// Handle to attached entity.
        /// </value>
        public Handle AttachedTo {
            get {
                string s = this.GetProperty(ConnectionPointReferenceUtil.strAttachedTo);
                // Handles are stored as hexadecimal text, for example "1A3" becomes 419.
                Int64 n = Convert.ToInt64(s, 16);
                return new Handle(n);
            }
            set {
                // Handle.ToString gives the hexadecimal form that the getter parses back.
                this.SetProperty(ConnectionPointReferenceUtil.strAttachedTo, value.ToString());
            }
        }

        /// <summary>
        /// Gets all data fields in a connection point data extension as Dictionary object.
        /// </summary>
        /// <returns>
        /// Dictionary object.
        /// </returns>
        public Dictionary<string, string> GetProperties(){
            Dictionary<string, string> dict = new Dictionary<string, string>();

            // Only data registered under BlockName is read, so extended data of other applications
            // does not affect the result.
            using (ResultBuffer rb = m_blkRef.GetXDataForApplication(ConnectionPointManager.BlockName)) {
                if (rb != null) {
                    bool IsName = true;
                    string name = string.Empty;
                    foreach (TypedValue value in rb) {
                        // first valid type is "1001 and, in this case, its value is name of regapp[string]"
                        // for each data field, following types are come out.
                        // - "1000" and its value is data field name [string]
                        // - "1000" and its value is data field value [string]
                        if (value.TypeCode == (int)DxfCode.ExtendedDataRegAppName) {
                            continue;
                        }else if(value.TypeCode == (int)DxfCode.ExtendedDataAsciiString){
                            // Strings alternate name, value, name, value; an odd count leaves the
                            // last name without a value and it is ignored.
                            if (IsName) {
                                name = value.Value.ToString();
                            } else {
                                // Add throws on a repeated name, which makes IsValid report false
                                // for such data.
                                dict.Add(name, value.Value.ToString());
                            }
                            IsName = (IsName == true)? false: true;
                        } else {
                            // exception
                            // data extension in a block reference is accessed before
                            // the connection point data extension is initialized.
                            throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.BadXData);
                        }
                    }
                }
            }
            // An empty dictionary is returned when the reference has no data for this application.
            return dict;
        }

        /// <summary>
        /// Sets all data fields from a Dictionary object.
        /// </summary>
        /// <remarks>
        /// This function sets all data fields. If the Dictionary does not contains
        /// a pair of data field name and its value, the data field will be removed.
        /// If you need an easy way to change a data field without changing others, consider using
        /// GetProperty or SetProperty.
        /// </remarks>
        /// <param name="props">
        /// A Dictionary object.
        /// </param>
        public void SetProperties(Dictionary<string, string> props){
            using (ResultBuffer rb = new ResultBuffer()) {
                // set name
                rb.Add(new TypedValue((int)DxfCode.ExtendedDataRegAppName, ConnectionPointManager.BlockName));
                foreach(KeyValuePair<string,string> kv in props){
                    // set a pair of data field name and its value
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, kv.Key));
                    rb.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, kv.Value));
                }
                // The buffer replaces the data stored under BlockName, so any field not in props
                // is removed.
                m_blkRef.XData = rb;
            }
        }

        /// <summary>
        /// Gets a value of a data field in a connection point data extension.
        /// </summary>
        /// <param name="propName">
        /// Name of a data field.
        /// </param>
        /// <returns>
        /// Value of a data field.
        /// </returns>
        public string GetProperty(string propName){
            Dictionary<string, string> dict = this.GetProperties();
            // Throws KeyNotFoundException when the field is absent.
            return dict[propName];
        }

        /// <summary>
        /// Sets a value of a data field in a connection point data extension
        /// </summary>
        /// <param name="propName">
        /// Name of a data field.
        /// </param>
        /// <param name="propValue">
        /// Value of a data field.
        /// </param>
        public void SetProperty(string propName, string propValue){
            // Read, change and rewrite the whole set, because extended data is replaced as one
            // block.
            Dictionary<string, string> dict = this.GetProperties();
            dict[propName] = propValue;
            this.SetProperties(dict);
        }

        /// <summary>
        /// Save information of a programmatic connection point to an XML file.
        /// </summary>
        /// <param name="strXmlFileName">
        /// Name of an XML file.
        /// </param>
        public void SaveToXml(string strXmlFileName){
            if (this.IsValid == false) {
                // throw exception
                throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput);
            }
            Dictionary<string, string> dict = new Dictionary<string, string>();

            // Position and direction come from the reference geometry, not from stored data.
            dict[ConnectionPointReferenceUtil.strRegApp] = ConnectionPointManager.BlockName;
            dict[ConnectionPointReferenceUtil.strLocation] = this.Position.ToString();
            dict[ConnectionPointReferenceUtil.strDirection] = this.Direction.ToString();

            // Stored fields are copied last, so a stored field with the same key as one above
            // replaces it in the file.
            foreach (KeyValuePair<string, string> kv in this.GetProperties()) {
                dict[kv.Key] = kv.Value;
            }

            ConnectionPointManager.SaveProperties(strXmlFileName, dict);
        }
    }
}
