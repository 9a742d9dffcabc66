using System;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Runtime;
using System.Xml;
using System.Collections.Generic;

namespace Autodesk.Interop.ConnectionPoint
{
    /// <summary>
    /// Static helpers for the connection point symbol. Every marker reference and its extended data
    /// are keyed by the same name, so the block definition and the registered application always
    /// share BlockName.
    /// </summary>
    public class ConnectionPointManager
    {
        /// <summary>
        /// Used both as the block table record name and as the RegApp name for the extended data;
        /// changing it orphans markers already stored in drawings.
        /// </summary>
        static private string strBlockName = "JALRANIX_CONNECTION_POINT";
        static private string strFileName = "JalranixConnectionPoint";

        public static string BlockName { get { return strBlockName; } }
        public static string FileName { get { return strFileName; } }

        /// <summary>
        /// Checks if the specified database contains a definition
        /// for a programmatic connection point.
        /// </summary>
        /// <param name="dwg">
        /// Database.
        /// </param>
        /// <returns>
        /// Returns true if the specified database contains a definition
        /// for a programmatic connection point.
        /// </returns>
        public static bool IsBlockTableRecordDefined(Database dwg)
        {
            // True only when a block table record named BlockName exists; ObjectId.Null means the
            // definition has not been created yet.
            return (ConnectionPointManager.GetBlockTableRecordId(dwg) != ObjectId.Null) ? true : false;
        }

        /// <summary>
        /// Gets the ObjectId of the programmatic connection point block table
        /// record.
        /// </summary>
        /// <param name="dwg">
        /// Database.
        /// </param>
        /// <returns>
        /// Returns the ObjectId of the programmatic connection point block table record, or
        /// Returns ObjectId.Null if the specified database does not contain a definition of the
        /// programmatic connection point.
        /// </returns>
        public static ObjectId GetBlockTableRecordId(Database dwg)
        {
            // Opens and commits its own transaction, so it must not be called while the caller
            // expects all work to stay inside an outer transaction of its own.
            ObjectId ret = ObjectId.Null;
            using (Transaction tr = dwg.TransactionManager.StartTransaction()) {
                ret = ConnectionPointManager.GetBlockTableRecordId(tr, dwg);
                tr.Commit();
            }
            return ret;
        }

        /// <summary>
        /// Gets the ObjectId of the programmatic connection point block table
        /// record.
        /// </summary>
        /// <param name="tr">
        /// Transaction.
        /// </param>
        /// <param name="dwg">
        /// Database.
        /// </param>
        /// <returns>
        /// Returns the ObjectId of the programmatic connection point block table record, or
        /// Returns ObjectId.Null if the specified database does not contain a definition of the
        /// programmatic connection point.
        /// </returns>
        public static ObjectId GetBlockTableRecordId(Transaction tr, Database dwg)
        {
            ObjectId ret = ObjectId.Null;
            // Reading the block table is enough here; this overload never modifies the database,
            // so callers can reuse it inside any open transaction.
            BlockTable bt = (BlockTable)tr.GetObject(dwg.BlockTableId, OpenMode.ForRead);
            if(bt.Has(ConnectionPointManager.BlockName)){
                ret = bt[ConnectionPointManager.BlockName];
            }
            return ret;
        }

        /// <summary>
        /// Extended data can only be attached under a registered application name, so the RegApp
        /// record must exist before any marker gets its data set.
        /// </summary>
        private static void AddRegAppTableRecord(Transaction tr, Database dwg)
        {
            RegAppTable regAppTbl = (RegAppTable)tr.GetObject(dwg.RegAppTableId, OpenMode.ForWrite);
            // Skips the add when the name is already registered, so calling this repeatedly on the
            // same database is harmless.
            if (regAppTbl.Has(ConnectionPointManager.BlockName) == false) {
                RegAppTableRecord rec = new RegAppTableRecord();
                rec.Name = ConnectionPointManager.BlockName;
                regAppTbl.Add(rec);
                tr.AddNewlyCreatedDBObject(rec, true);
            }
        }

        /// <summary>
        /// Creates a block table record which works as a programmatic connection point
        /// when the block table record is inserted as a block reference.
        /// </summary>
        /// <param name="dwg">
        /// Database to which the programmatic connection point block
        /// table record is added.
        /// </param>
        /// <returns>
        /// Returns the ObjectId of the newly created programmatic connection point
        /// block table record.
        /// </returns>
        public static ObjectId CreateBlockTableRecord(Database dwg) {
            // Wraps the transaction overload and commits it; if creation throws, the transaction
            // is disposed without commit and nothing is added.
            ObjectId ret = ObjectId.Null;
            using (Transaction tr = dwg.TransactionManager.StartTransaction()) {
                ret = ConnectionPointManager.CreateBlockTableRecord(tr, dwg);
                tr.Commit();
            }
            return ret;
        }

        /// <summary>
        /// Creates a block table record which works as a programmatic connection point
        /// when the block table record is inserted as a block reference.
        /// </summary>
        /// <param name="tr">
        /// Transaction
        /// </param>
        /// <param name="dwg">
        /// Database to which the programmatic connection point block
        /// table record is added.
        /// </param>
        /// <returns>
        /// Returns the ObjectId of the newly created programmatic connection point
        /// block table record.
        /// </returns>
        public static ObjectId CreateBlockTableRecord(Transaction tr, Database dwg) {

            // Registered first so that markers inserted from this definition can store their data
            // straight away.
            ConnectionPointManager.AddRegAppTableRecord(tr, dwg);

            BlockTable bt = (BlockTable)tr.GetObject(dwg.BlockTableId, OpenMode.ForWrite);
            BlockTableRecord btr = new BlockTableRecord();
            btr.Name = ConnectionPointManager.BlockName;
            // Has no check for an existing definition; callers should test
            // IsBlockTableRecordDefined first, because a second record with the same name is
            // rejected by the block table.
            ObjectId btrId = bt.Add(btr);
            tr.AddNewlyCreatedDBObject(btr, true);

            // Creates a visual representation of the connection point.
            Solid3d sol_01 = new Solid3d();
            // A unit cube lifted by 0.5 so it spans z from 0 to 1, covering the upper half of the
            // sphere below.
            sol_01.CreateBox(1.0, 1.0, 1.0);
            sol_01.TransformBy(Matrix3d.Displacement(new Vector3d(0.0, 0.0, 0.5)));

            Solid3d sol_02 = new Solid3d();
            sol_02.CreateSphere(0.5);
            sol_02.Color = Color.FromColor(System.Drawing.Color.DarkRed);
            // Subtracting the cube leaves only the lower hemisphere, z from -0.5 to 0, as the base
            // of the marker; sol_01 itself is never added to the block.
            sol_02.BooleanOperation(BooleanOperationType.BoolSubtract, sol_01);
            sol_01.Dispose();

            btr.AppendEntity(sol_02);
            tr.AddNewlyCreatedDBObject(sol_02, true);

            Solid3d sol_03 = new Solid3d();
            // A thin rod of height 2 and radius 0.1; frustums are centred on their height, so the
            // shift by 1.0 below places it from z 0 to z 2.
            sol_03.CreateFrustum(2.0, 0.1, 0.1, 0.1);
            sol_03.Color = Color.FromColor(System.Drawing.Color.DarkBlue);
            sol_03.TransformBy(Matrix3d.Displacement(new Vector3d(0.0, 0.0, 1.0)));
            btr.AppendEntity(sol_03);
            tr.AddNewlyCreatedDBObject(sol_03, true);

            Solid3d sol_04 = new Solid3d();
            // A cone of height 0.3 tapering to a point; centred at z 2.0 it spans 1.85 to 2.15,
            // making an arrowhead along the block's +Z, which follows the reference's normal.
            sol_04.CreateFrustum(0.3, 0.2, 0.2, 0.0);
            sol_04.Color = Color.FromColor(System.Drawing.Color.DarkBlue);
            sol_04.TransformBy(Matrix3d.Displacement(new Vector3d(0.0, 0.0, 2.0)));
            btr.AppendEntity(sol_04);
            tr.AddNewlyCreatedDBObject(sol_04, true);
            return btrId;
        }


        /// <summary>
        /// Connects two programmatic connection points, which are represented by block reference.
        /// </summary>
        /// <param name="br1">
        /// Block Reference to which the GUID of br2 is delivered.
        /// </param>
        /// <param name="br2">
        /// Block Reference from which the GUID is delivered to br1
        /// </param>
        /// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
        /// An exception with Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput is thrown,
        /// if either br1 or br2 is not a valid programmatic connection point.
        /// </exception>
        public static void Connect(BlockReference br1, BlockReference br2)
        {
            ConnectionPointReferenceUtil cpRef1 = new ConnectionPointReferenceUtil(br1);
            ConnectionPointReferenceUtil cpRef2 = new ConnectionPointReferenceUtil(br2);

            // Both ends must already carry a GUID and an attached handle; the link is made by
            // copying br2's GUID into br1, so br1 must be open for write.
            if (cpRef1.IsValid && cpRef2.IsValid) {
                // Two markers count as connected when they share one GUID; br2 is left untouched.
                cpRef1.Guid = cpRef2.Guid;
            } else {
                throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput);
            }
            return;
        }

        /// <summary>
        /// Connects two programmatic connection points, which are represented by block reference.
        /// </summary>
        /// <param name="brId1">
        /// Block Reference to which the GUID of br2 is delivered.
        /// </param>
        /// <param name="brId2">
        /// Block Reference from which the GUID is delivered to br1
        /// </param>
        /// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
        /// An exception with Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput is thrown,
        /// if either br1 or br2 is not a valid programmatic connection point.
        /// </exception>
        public static void Connect(ObjectId brId1, ObjectId brId2)
        {
            // Both ids are assumed to be in the same database, since only brId1's database starts
            // the transaction.
            Database dwg = brId1.Database;
            using (Transaction tr = dwg.TransactionManager.StartTransaction()) {
                ConnectionPointManager.Connect(tr, brId1, brId2);
                tr.Commit();
            }
        }

        /// <summary>
        /// Connects two programmatic connection points, which are represented by block reference.
        /// </summary>
        /// <param name="tr">
        /// transaction
        /// </param>
        /// <param name="brId1">
        /// Block Reference to which the GUID of br2 is delivered.
        /// </param>
        /// <param name="brId2">
        /// Block Reference from which the GUID is delivered to br1
        /// </param>
        /// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
        /// An exception with Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput is thrown,
        /// if either br1 or br2 is not a valid programmatic connection point.
        /// </exception>
        public static void Connect(Transaction tr, ObjectId brId1, ObjectId brId2)
        {
            BlockReference br1 = (BlockReference)tr.GetObject(brId1, OpenMode.ForWrite);
            // Only br1 is written to, so br2 is opened for read.
            BlockReference br2 = (BlockReference)tr.GetObject(brId2, OpenMode.ForRead);
            ConnectionPointManager.Connect(br1, br2);
        }

        /// <summary>
        /// Disconnect a programmatic connection point from a attached entity.
        /// </summary>
        /// <param name="brId">
        /// Programmatic connection point which is represented by block reference.
        /// </param>
        /// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
        /// An exception with Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput is thrown,
        /// if brId is not a valid programmatic connection point.
        /// </exception>
        public static void Disconnect(ObjectId brId)
        {
            Database dwg = brId.Database;
            using (Transaction tr = dwg.TransactionManager.StartTransaction()) {
                ConnectionPointManager.Disconnect(tr, brId);
                tr.Commit();
            }
        }

        /// <summary>
        /// Disconnect a programmatic connection point from a attached entity.
        /// </summary>
        /// <param name="tr">
        /// Transaction
        /// </param>
        /// <param name="brId">
        /// Programmatic connection point which is represented by block reference.
        /// </param>
        /// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
        /// An exception with Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput is thrown,
        /// if brId is not a valid programmatic connection point.
        /// </exception>
        public static void Disconnect(Transaction tr, ObjectId brId)
        {
            BlockReference br = (BlockReference)tr.GetObject(brId, OpenMode.ForWrite);
            ConnectionPointManager.Disconnect(br);
        }

        /// <summary>
        /// Disconnect a programmatic connection point from a attached entity.
        /// </summary>
        /// <param name="br">
        /// Programmatic connection point which is represented by block reference.
        /// </param>
        /// <exception cref="Autodesk.AutoCAD.Runtime.Exception">
        /// An exception with Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput is thrown,
        /// if brId is not a valid programmatic connection point.
        /// </exception>
        public static void Disconnect(BlockReference br)
        {
            ConnectionPointReferenceUtil cpRef = new ConnectionPointReferenceUtil(br);
            if (cpRef.IsValid) {
                // A fresh GUID breaks the link because no other marker can share it; the attached
                // handle stays unchanged.
                cpRef.Guid = Guid.NewGuid();
            } else {
                throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidInput);
            }
            return;
        }

        /// <summary>
        /// Checks whether a block reference represents a programmatic connection point.
        /// </summary>
        /// <param name="blkRef">
        /// Block reference to be checked.
        /// </param>
        /// <returns>
        /// Returns true if blkRef represents a programmatic connection point, otherwise returns false.
        /// </returns>
        public static bool IsConnectionPoint(BlockReference blkRef)
        {
            ConnectionPointReferenceUtil cpRef = new ConnectionPointReferenceUtil(blkRef);
            return cpRef.IsValid;
        }


        /// <summary>
        /// Createa a block reference which works as a programmatic connection point
        /// </summary>
        /// <param name="tr">
        /// Transaction
        /// </param>
        /// <param name="btr">
        /// Block Table Record where block reference will be created.
        /// </param>
        /// <returns>
        /// Returns a block reference which works as a programmatic connection point
        /// </returns>
        public static BlockReference CreateBlockReference(Transaction tr, BlockTableRecord btr)
        {
            // The definition must already exist in the database that owns btr, otherwise
            // NotApplicable is thrown and no reference is added.
            ObjectId objId = ConnectionPointManager.GetBlockTableRecordId(tr, btr.Database);
            if (objId == ObjectId.Null) {
                // programmatic connection point is not defined in the drawing.
                throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NotApplicable);
            }

            BlockReference br = new BlockReference(Autodesk.AutoCAD.Geometry.Point3d.Origin,
                                                   objId);
            // The reference has to be appended to the database before its extended data can be
            // written below.
            btr.AppendEntity(br);
            tr.AddNewlyCreatedDBObject(br, true);
            ConnectionPointReferenceUtil cpRef = new ConnectionPointReferenceUtil(br);
            // Only the GUID is set here, so the new marker has no attached handle yet and IsValid
            // returns false until AttachedTo is assigned.
            cpRef.Guid = Guid.NewGuid();
            return br;
        }

        /// <summary>
        /// Loads Dictionary-type object which is accessed by key-values from the specified XML file.
        /// </summary>
        /// <param name="strXmlFileName">
        /// XML file name.
        /// </param>
        /// <returns>
        /// Returns loaded dictionaly-type object.
        /// </returns>
        public static Dictionary<string, string> LoadProperties(string strXmlFileName)
        {
            Dictionary<string, string> dict = new Dictionary<string, string>();
            XmlDocument doc = new XmlDocument();
            // With no resolver, external DTDs and entities referenced by the file are not fetched
            // while loading.
            doc.XmlResolver = null;
            doc.Load(strXmlFileName);
            string strPath = "//ConnectionPoint/Attributes/Attribute";
            XmlNodeList nodes = doc.SelectNodes(strPath);
            // Any matching path anywhere in the document is read; a missing name or value
            // attribute reads as an empty string.
            foreach (XmlNode node in nodes) {
                string name = string.Empty;
                XmlAttribute atrName = node.Attributes["name"];
                if (atrName != null) {
                    name = atrName.Value;
                }
                string val = string.Empty;
                XmlAttribute atrVal = node.Attributes["value"];
                if (atrVal != null) {
                    val = atrVal.Value;
                }
                // Entries without a name are dropped; a repeated name keeps the value that comes
                // last in the file.
                if (0 < name.Length) {
                    dict[name] = val;
                }
            }
            return dict;
        }

        /// <summary>
        /// Saves Dictionary-type object to the specified XML file.
        /// </summary>
        /// <remarks>
        /// <paramref name="strXmlFileName"/> is a name of an XML file which stores the
        /// specified dictionary.
        /// </remarks>
        /// <param name="strXmlFileName"></param>
        /// <param name="props"></param>
        public static void SaveProperties(string strXmlFileName, Dictionary<string, string> props)
        {
            XmlDocument doc = new XmlDocument();
            XmlElement attRoot = doc.CreateElement("ConnectionPoint");
            doc.AppendChild(attRoot);

            XmlElement attList = doc.CreateElement("Attributes");
            attRoot.AppendChild(attList);

            // Writes one Attribute element per entry, producing the layout that LoadProperties
            // reads back.
            foreach (KeyValuePair<string, string> kv in props) {
                XmlElement att = doc.CreateElement("Attribute");
                attList.AppendChild(att);
                XmlAttribute attName = doc.CreateAttribute("name");
                XmlAttribute attVal = doc.CreateAttribute("value");
                attName.Value = kv.Key;
                attVal.Value = kv.Value;
                att.Attributes.Append(attName);
                att.Attributes.Append(attVal);
            }

            // Overwrites any existing file with the same name.
            doc.Save(strXmlFileName);
            return;
        }
    }
}
