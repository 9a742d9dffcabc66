/*
 * Provides helpers for the connection-point block in AutoCAD drawings: picking a nested block
 * through the editor, gathering block references, highlighting, and building pick lists for a
 * form. SelectNestedBlock asks the editor for a nested entity and rebuilds its container chain
 * from outermost to picked. It returns the first block reference whose name contains
 * ConnectionPointManager.BlockName, and optionally reports whether the outermost container's
 * definition is an external reference. LoadNominalSizes and LoadEndTypes read and parse the same
 * XML file next to the application on every call, with external resolution turned off.
 * GetHiddenProperties supplies the property keys that Tooltips leaves out of its text.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Xml;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;

namespace Autodesk.Interop.ConnectionPoint
{
    public class ConnectorUtils
    {
        /// <summary>
        /// Builds a new collection on each call, so a caller may change it without affecting
        /// others; Tooltips checks each property key against it and omits matches.
        /// </summary>
        public static StringCollection GetHiddenProperties()
        {
            StringCollection sc = new StringCollection();
            sc.Add(ConnectionPointReferenceUtil.strRegApp);
            sc.Add(ConnectionPointReferenceUtil.strGuid);
            sc.Add(ConnectionPointReferenceUtil.strAttachedTo);
            sc.Add(ConnectionPointReferenceUtil.strLocation);
            sc.Add(ConnectionPointReferenceUtil.strDirection);

            return sc;
        }

        public static void HighlightBlockRef(ObjectId id, TransactionManager tm)
        {
            // Opens the object for write in the caller's transaction, so tm must have one active.
            // The name test uses exact Equals, unlike the Contains test in the other methods, and
            // anything else returns silently without highlighting.
            DBObject obj = (DBObject)tm.GetObject(id, OpenMode.ForWrite);
            if (!(obj is BlockReference))
                return;

            BlockReference br = obj as BlockReference;
            if (!br.Name.Equals(ConnectionPointManager.BlockName))
                return;

            br.Highlight();
        }

        /// <summary>
        /// For each block reference placed directly in btr whose definition name contains
        /// BlockName, appends the ids from GetBlockReferenceIds(true, true) for that definition to
        /// blockIds. Ids are appended without checking for ones already present, so two references
        /// to one definition add its list twice.
        /// </summary>
        public static void CheckXrefForABC(TransactionManager tm, BlockTableRecord btr, ObjectIdCollection blockIds)
        {
            Entity entity;
            BlockReference br;
            BlockTableRecord btr1;
            ObjectIdCollection subBlockIds;

            foreach (ObjectId id in btr)
            {
                // Ids that are not entities, or entities that are not block references, are
                // skipped.
                entity = tm.GetObject(id, OpenMode.ForRead) as Entity; 

                if (entity == null)
                    continue;

                br = entity as BlockReference;
                if (br == null)
                    continue;

                btr1 = (BlockTableRecord)tm.GetObject(br.BlockTableRecord, OpenMode.ForRead);

                if (!btr1.Name.Contains(ConnectionPointManager.BlockName))
                    continue;

                subBlockIds = new ObjectIdCollection();
                subBlockIds = btr1.GetBlockReferenceIds(true, true);

                foreach (ObjectId idSub in subBlockIds)
                    blockIds.Add(idSub);
            }
        }

        /// <summary>
        /// Select nested Block
        ///     isFromXRef indiates the Block is in an XRef.
        /// </summary>
        /// <param name="prompt"></param>
        /// <param name="idBlock"></param>
        /// <param name="isFromXRef"></param>
        public static void SelectNestedBlock(string prompt, out ObjectId idBlock, out bool isFromXRef)
        {
            ObjectId idOutSide = ObjectId.Null;
            // idOutSide receives the outermost container of the pick, or the picked entity itself
            // when it has no containers, and stays Null when the prompt is cancelled.
            idBlock = GetNestedBlockId(prompt, out idOutSide);

            isFromXRef = IsFromXRef(idOutSide);
        }

        /// <summary>
        /// Same pick without the external-reference check, for callers that only need the block id.
        /// </summary>
        public static void SelectNestedBlock(string prompt, out ObjectId idBlock)
        {
            ObjectId idOutSide = ObjectId.Null;
            idBlock = GetNestedBlockId(prompt, out idOutSide);
        }

        /// <summary>
        /// Determins if the Block is from XRef
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        private static bool IsFromXRef(ObjectId id)
        {
            // A cancelled pick arrives here as Null and gives false without starting a
            // transaction.
            if (id == ObjectId.Null)
                return false;

            bool bRet = false;
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;

            using (Transaction trans = db.TransactionManager.StartTransaction())
            {
                // If id is not a BlockReference, such as a plain entity picked at top level, the
                // cast throws, the transaction is aborted and the result stays false.
                try
                {
                    BlockReference br = (BlockReference)trans.GetObject(id, OpenMode.ForRead);
                    BlockTableRecord btr = (BlockTableRecord)trans.GetObject(br.BlockTableRecord, OpenMode.ForRead);

                    bRet = btr.IsFromExternalReference;
                    trans.Commit();
                }
                catch (System.Exception)
                {
                    trans.Abort();
                }
            }

            return bRet;
        }

        /// <summary>
        /// Get the Block's BlockReference ObjectId
        /// </summary>
        /// <param name="prompt"></param>
        /// <param name="outSideObjId"></param>
        /// <returns></returns>
        private static ObjectId GetNestedBlockId(string prompt, out ObjectId outSideObjId)
        {
            outSideObjId = ObjectId.Null;
            ObjectId idBlock = ObjectId.Null;
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;

            PromptNestedEntityResult res = ed.GetNestedEntity(prompt);
            if (res.Status == PromptStatus.OK)
            {
                // The loop fills containers in reverse order so that containers[0] is the
                // outermost entity and the picked entity sits last, the order FullSubentityPath
                // and Highlight on the outermost entity use. Example: GetContainers gives [inner,
                // outer], length 2, so containers becomes [outer, inner, picked].
                ObjectId[] outSideObjIds = res.GetContainers();

                ObjectId id = res.ObjectId;

                int length = outSideObjIds.Length;
                ObjectId[] containers = new ObjectId[length + 1];
                for (int i = 0; i < length; i++)
                {
                    ObjectId tempId = (ObjectId)outSideObjIds.GetValue(length - i - 1);
                    containers.SetValue(tempId, i);
                }
                containers.SetValue(id, length);
                FullSubentityPath path = new FullSubentityPath(containers, new SubentityId());

                using (Transaction trans = doc.TransactionManager.StartTransaction())
                {
                    outSideObjId = (ObjectId)containers.GetValue(0);
                    Entity entOutmost = (Entity)trans.GetObject(outSideObjId, OpenMode.ForRead);
                    entOutmost.Highlight(path, false);

                    // Searches from the outermost entity inward and stops at the first block
                    // reference whose name contains BlockName, so with nested matches the
                    // outermost one wins; the picked entity itself is checked last.
                    for (int i = 0; i < length + 1; i++)
                    {
                        ObjectId tempId = (ObjectId)containers.GetValue(i);
                        object tempObj = trans.GetObject(tempId, OpenMode.ForRead);
                        if (tempObj is BlockReference)
                        {
                            BlockReference br = tempObj as BlockReference;
                            if (br.Name.Contains(ConnectionPointManager.BlockName))
                            {
                                idBlock = tempId;
                                break;
                            }
                        }
                    }

                    trans.Commit();
                }
            }

            // Stays Null when the prompt is not OK or no entity on the path is a matching block
            // reference.
            return idBlock;
        }

        /// <summary>
        /// Loads units for advance block creator form
        /// </summary>
        /// <returns></returns>
        public static List<BindingObject> LoadUints()
        {
            List<BindingObject> bindingObjects = new List<BindingObject>();
            bindingObjects.Add(new BindingObject { DisplayMember = LocalResources.IDS_ABC_IMPERIAL, ValueMember = LocalResources.IDS_ABC_IMPERIAL });
            bindingObjects.Add(new BindingObject { DisplayMember = LocalResources.IDS_ABC_METRIC, ValueMember = LocalResources.IDS_ABC_METRIC });

            return bindingObjects;
        }

        /// <summary>
        /// Load nominal sizes for advance block creator
        /// </summary>
        /// <param name="unit"></param>
        /// <returns></returns>
        public static List<BindingObject> LoadNominalSizes(Unit unit)
        {
            // The file is ConnectionPointManager.FileName plus ".xml" in the AppDomain base
            // directory; XmlDocument.Load throws if it is missing or malformed.
            List<BindingObject> bindingObjects = new List<BindingObject>();

            string strInstallFolder = AppDomain.CurrentDomain.BaseDirectory;
            string strFileName = Path.Combine(strInstallFolder, string.Format("{0}.xml", ConnectionPointManager.FileName));
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.XmlResolver = null;
            xmlDocument.Load(strFileName);

            string strUnit = string.Empty;
            string strXPathPerUnit = string.Empty;

            // Any other Unit value leaves the XPath empty and returns an empty list.
            if (unit == Unit.English)
            {
                strXPathPerUnit = "//ConnectionPoint/PickListValues/NominalSizes/Imperial/Value";
                strUnit = "\"";
            }
            else if (unit == Unit.Metric)
            {
                strXPathPerUnit = "//ConnectionPoint/PickListValues/NominalSizes/Metric/Value";
                strUnit = "mm";
            }

            if (!string.IsNullOrEmpty(strXPathPerUnit))
            {
                XmlNode node = xmlDocument.SelectSingleNode(strXPathPerUnit);
                if (node != null)
                {
                    string strValues = node.InnerText;

                    // Split keeps spaces and empty entries. Example: Metric with InnerText "15,20"
                    // gives values "15" and "20" shown as "15 mm" and "20 mm"; Imperial appends a
                    // double quote as the inch mark instead.
                    foreach (string size in strValues.Split(new char[] { ',' }))
                    {
                        BindingObject obj = new BindingObject();
                        obj.ValueMember = size;
                        obj.DisplayMember = string.Format("{0} {1}", size, strUnit);

                        bindingObjects.Add(obj);
                    }
                }
            }

            return bindingObjects;
        }

        /// <summary>
        /// Load end types for advance block creator
        /// </summary>
        /// <returns></returns>
        public static List<BindingObject> LoadEndTypes()
        {
            List<BindingObject> bindingObjects = new List<BindingObject>();

            string strInstallFolder = AppDomain.CurrentDomain.BaseDirectory;
            string strFileName = Path.Combine(strInstallFolder, string.Format("{0}.xml", ConnectionPointManager.FileName));
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.XmlResolver = null;
            xmlDocument.Load(strFileName);

            // Every matching node is taken; the value comes from its first attribute and the
            // display text from its second, chosen by position rather than by name.
            string strXPath = "//ConnectionPoint/PickListValues/EndTypes/EndType";
            XmlNodeList list = xmlDocument.SelectNodes(strXPath);

            foreach (XmlNode node in list)
            {
                BindingObject obj = new BindingObject();
                obj.ValueMember = node.Attributes[0].Value;
                obj.DisplayMember = node.Attributes[1].Value;

                bindingObjects.Add(obj);
            }

            return bindingObjects;
        }
    }

    /// <summary>
    /// Holds a value and display text pair for list controls on the block creator form.
    /// </summary>
    public class BindingObject
    {
        public string ValueMember { get; set; }
        public string DisplayMember { get; set; }
    }

}
