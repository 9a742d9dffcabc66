/*
 * Helpers for converting MText into annotation features. A static constructor reads an embedded
 * AnnotationSchema.xml resource once into a cached MgFeatureSchema. CreateAnnotationLayer reuses
 * that cached schema: it renames the schema and its class, sets the identity column to an integer
 * type the target FDO provider can auto-generate, applies the schema to the feature source, calls
 * back to fill the data store and then creates a text layer in the current map. Other helpers fill
 * a combo box with the active drawing's unlocked layers, add a layer under a unique numbered name,
 * and insert a bold-off code before the first content separator of an MText. The cached schema is
 * changed in place on every CreateAnnotationLayer call, so each call overwrites the names set by
 * the one before.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Bitmap = System.Drawing.Bitmap;
using Rectangle = System.Drawing.Rectangle;
using RegionOfInterest = System.Drawing.RectangleF;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Windows;

using Autodesk.Gis.Map.Shared.WPFControls;

using Autodesk.AutoCAD.EditorInput;
using Autodesk.Gis.Map.Platform;
using Autodesk.Gis.Map.Platform.Utils;
using Autodesk.Gis.Map.Platform.Internal;

using OSGeo.MapGuide;

using Textbox = System.Windows.Controls.TextBox;
using Image = System.Windows.Controls.Image;
using ComboBox = System.Windows.Controls.ComboBox;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Connections.Capabilities;
using OSGeo.FDO.Schema;

namespace Autodesk.Gis.Map.TextEdit.UI
{
    using DataType = OSGeo.FDO.Schema.DataType;

    internal static class Utils
    {
        /// <summary>
        /// Runs once, before Utils is first used. The parsed schema is kept only when the XML
        /// yields at least one schema; otherwise _annotationSchema stays null.
        /// </summary>
        static Utils()
        {
            var annotationSchemaXml = getAnnotationSchema();
            var sc = Util.FeatureService.XmlToSchema(annotationSchemaXml);
            if (sc.Count > 0)
                _annotationSchema = sc.First();
        }

        /// <summary>
        /// Builds the resource name from this class's namespace, e.g.
        /// Autodesk.Gis.Map.TextEdit.UI.Resources.AnnotationSchema.xml, and returns the whole
        /// resource as text.
        /// </summary>
        static string getAnnotationSchema()
        {
            const string name = "AnnotationSchema.xml";
            var resName = typeof(Utils).Namespace + ".Resources." + name; //NOXLATE

            using (var s = typeof(Utils).Assembly.GetManifestResourceStream(resName))
            {
                using (var sr = new System.IO.StreamReader(s))
                {
                    return sr.ReadToEnd();
                }
            }
        }

        /// <summary>
        /// Shared template schema. CreateAnnotationLayer changes its name, its class name and its
        /// identity data type in place before applying it.
        /// </summary>
        static MgFeatureSchema _annotationSchema;

        /// <summary>
        /// Load document layers into the combobox for the Quadator layer
        /// </summary>
        /// <param name="quadatorLayerCombo"></param>
        /// <param name="createNewLayerLabel"></param>
        /// <param name="selectedLayer"></param>
        internal static void LoadLayers(ComboBox quadatorLayerCombo, string createNewLayerLabel, string selectedLayer = "")
        {
            // With no active document the combo box is left untouched, and the create-new entry is
            // not added either.
            var doc = Application.DocumentManager.MdiActiveDocument;
            if (null == doc)
                return;

            // Set only when selectedLayer names an existing layer that is not locked. It decides
            // below whether that layer can be preselected.
            bool selLayerNotLocked = false;
            using (var trans = doc.TransactionManager.StartTransaction())
            {
                var lyrTable = (LayerTable)trans.GetObject(doc.Database.LayerTableId, OpenMode.ForRead);
                foreach (ObjectId layerId in lyrTable)
                {
                    var record = (LayerTableRecord)trans.GetObject(layerId, OpenMode.ForRead);

                    // The match runs before the lock test, so it checks the lock itself and a
                    // locked selected layer does not set the flag.
                    if (!selLayerNotLocked)
                    {
                        if (!string.IsNullOrEmpty(selectedLayer) && selectedLayer == record.Name && !record.IsLocked)
                            selLayerNotLocked = true;
                    }

                    //skip the locked layers
                    if (record.IsLocked)
                        continue;

                    // Only unlocked layer names reach the combo box, in the order the layer table
                    // enumerates them.
                    quadatorLayerCombo.Items.Add(record.Name);
                }
            }

            //add the option to create a new layer
            quadatorLayerCombo.Items.Insert(0, createNewLayerLabel);

            // Falls back to the create-new entry at index 0 when no layer was requested, when the
            // requested layer is missing or locked, or when the label itself was requested. For
            // example, a locked "Roads" leaves index 0 selected.
            if (string.IsNullOrEmpty(selectedLayer) || !selLayerNotLocked || (selectedLayer == createNewLayerLabel))
            {
                if (quadatorLayerCombo.Items.Count > 0)
                    quadatorLayerCombo.SelectedIndex = 0;
            }
            else
            {
                quadatorLayerCombo.SelectedItem = selectedLayer;
            }
        }

        /// <summary>
        /// Adds a layer to the active drawing under a name not yet in the layer table and returns
        /// the name actually used. With no active document it returns the input unchanged.
        /// </summary>
        internal static string CreateNewQuadatorLayer(string quadatorLayerName)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            if (null == doc)
                return quadatorLayerName;

            // The document lock is held around the whole transaction so the layer table can be
            // opened for write.
            using (doc.LockDocument())
            {
                using (var trans = doc.TransactionManager.StartTransaction())
                {
                    var lyrTable = (LayerTable)trans.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite);

                    //add no. at the end if the layer already exists
                    int appendIndex = 0;
                    // Digits are appended to the name built so far, not to the original name. If Q
                    // and Q1 exist, the loop tries Q1 and then Q12, and the result is Q12.
                    while (lyrTable.Has(quadatorLayerName))
                        quadatorLayerName += (++appendIndex).ToString();

                    var record = new LayerTableRecord();
                    record.Name = quadatorLayerName;
                    lyrTable.Add(record);

                    // The new record is registered with the transaction before Commit so that it
                    // is kept in the database together with the table change.
                    trans.AddNewlyCreatedDBObject(record, true);
                    trans.Commit();
                }
            }
            return quadatorLayerName;
        }

        /// <summary>
        /// Loads the named linetype from quadator.lin, located through the host's file search, into
        /// the document's database. Returns false when either step throws an AutoCAD runtime
        /// exception.
        /// </summary>
        internal static bool LoadLinetypes(Document doc, string linetype)
        {
            Database database = doc.Database;
            bool bLoadedLinetype = true;
            try
            {
                using (doc.LockDocument())
                {
                    // Undo recording is off while the file loads; the finally block turns it back
                    // on whether loading succeeds or fails.
                    database.DisableUndoRecording(true);

                    // FindFile throws when quadator.lin cannot be found; the catch turns that into a
                    // false return.
                    string sfilename = HostApplicationServices.Current.FindFile("quadator.lin", database, FindFileHint.Default);
                    database.LoadLineTypeFile(linetype, sfilename);
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception)
            {
                // Only AutoCAD runtime exceptions are turned into false. Other exception types
                // propagate after the finally block has re-enabled undo recording.
                bLoadedLinetype = false;
            }
            finally
            {
                database.DisableUndoRecording(false);
            }

            return bLoadedLinetype;
        }

        /// <summary>
        /// Shows an error TaskDialog with the given caption and main message and a single OK
        /// button.
        /// </summary>
        internal static void ShowErrorDialog(string error, string mainMessage)
        {
            var dialog = new Autodesk.Windows.TaskDialog
            {
                WindowTitle = error, // Caption
                MainIcon = TaskDialogIcon.IconError, // Icon
                MainInstruction = mainMessage, // Text
                CommonButtons = TaskDialogCommonButtons.Ok
            };

            dialog.Show();
        }

        /// <summary>
        /// Builds an annotation feature class in the chosen feature source and returns the ObjectId
        /// of the text layer created for it. A read-only file-based store instead gets errorHandler
        /// called and ObjectId.Null returned. targetFeatureClass is passed by ref so the caller
        /// receives the name actually used after numbering.
        /// </summary>
        internal static ObjectId CreateAnnotationLayer(string selectedFSResId, string selectedSchema,
                                                        ref string targetFeatureClass, System.Action<MgResourceIdentifier, string> populateDataStore, System.Action errorHandler)
        {
            var targetFS = new MgResourceIdentifier(selectedFSResId);
            if (CheckIfTargetDataStoreFileBasedAndReadOnly(targetFS))
            {
                errorHandler();
                return ObjectId.Null;
            }

            #region create the annotation layer

            //add no. at the end if the feature class already exists
            int appendIndex = 0;
            var existingClasses = Util.FeatureService.GetClasses(targetFS, selectedSchema);
            // Uses the same cumulative numbering as for layers: with Text and Text1 present, Text
            // becomes Text1 and then Text12.
            while (existingClasses.Contains(targetFeatureClass))
                targetFeatureClass += (++appendIndex).ToString();

            //using the reselected schema, it may not be the same as in the annotation layer definition (AcMapMap.GetCurrentMap())

            _annotationSchema.Name = selectedSchema; // just to make sure. A resourceId and a schema name are required for an MgAcdbBaseFeatureSource

            // The identity column is adjusted only when the template holds exactly one class.
            // Otherwise the schema is applied as loaded, apart from its new name.
            if (_annotationSchema.GetClasses().Count == 1)
            {
                var cls = _annotationSchema.GetClasses().GetItem(0);
                cls.Name = targetFeatureClass;
                var idDefs = cls.GetIdentityProperties();
                var props = cls.GetProperties();

                // Only the first identity property is changed, and the cast throws if it is not a
                // data property.
                var idProp = (MgDataPropertyDefinition)idDefs[0];
                idProp.SetNullable(false); //using the PK as the anchor
                // The MGOS Feature Service Uses MgAcdbBaseFeatureSource to retrieve and save the features, which casts the Id column to a long (Int64)
                // So we have to use higher precision data type instead
                var props0 = (AcMapFeatureService)Util.FeatureService;
                var conn = props0.GetFdoConnection(targetFS);
                var caps = (ISchemaCapabilities)conn.SchemaCapabilities;
                DataType[] supportedAutoGenTypes = caps.SupportedAutoGeneratedTypes;
                // Picks the widest integer type the provider can auto-generate: Int64 first, then
                // Int32, then Int16. If none of the three is listed, Int64 is kept. For example, a
                // provider listing only Int32 and Int16 gets Int32.
                int propDataType = MgPropertyType.Int64;
                if (!supportedAutoGenTypes.Contains(DataType.DataType_Int64))
                {
                    if (supportedAutoGenTypes.Contains(DataType.DataType_Int32))
                        propDataType = MgPropertyType.Int32;
                    else if (supportedAutoGenTypes.Contains(DataType.DataType_Int16))
                        propDataType = MgPropertyType.Int16;
                }
                // The same type is set on the identity definition and on the class property found
                // under the same name, so the two agree.
                idProp.DataType = propDataType;
                var propInfo = (MgDataPropertyDefinition)props.GetItem(idProp.Name);
                propInfo.DataType = propDataType;
            }

            // The schema is applied before populateDataStore runs, so the callback sees the new
            // class in the feature source.
            Util.FeatureService.ApplySchema(targetFS, _annotationSchema);

            populateDataStore(targetFS, selectedSchema);

            // The layer is created in the current map from the feature source, the schema name and
            // the final class name.
            return MapExtensions.CreateTextLayer(AcMapMap.GetCurrentMap(), targetFS.ToString(), selectedSchema, targetFeatureClass);

            #endregion
        }

        /// <summary>
        /// Overload that takes the resource id and the first schema of the feature source, which
        /// must have at least one schema. The returned layer ObjectId is not passed back to the
        /// caller.
        /// </summary>
        internal static void CreateAnnotationLayer(FeatureSource selectedFS, ref string targetFeatureClass,
                                                   System.Action<MgResourceIdentifier, string> populateDataStore,
                                                   System.Action errorHandler)
        {
            string selectedFSResId = selectedFS.ResourceId;
            string selectedSchema = selectedFS.Schemas[0].Name;

            CreateAnnotationLayer(selectedFSResId, selectedSchema,
                                  ref targetFeatureClass, populateDataStore, errorHandler);
        }

        #region Utils

        /// <summary>
        /// True only when the provider name contains the SDF or SQLite provider identifier and the
        /// file-based connection is read-only. For any other provider the &amp;&amp;
        /// short-circuits, so the read-only check is never made and the result is false.
        /// </summary>
        internal static bool CheckIfTargetDataStoreFileBasedAndReadOnly(MgResourceIdentifier targetFS)
        {
            string providerName = FeatureServiceExtensions.GetProviderName(Util.FeatureService, Util.ResourceService, targetFS.ToString());
            // Check if it is a known file-based provider
            return (providerName.Contains(FeatureServiceExtensions.SDFProvider) ||
                    providerName.Contains(FeatureServiceExtensions.SqliteProvider))
                   &&
                   FeatureServiceExtensions.IsFileBasedConnectionReadOnly(Util.FeatureService, Util.ResourceService, targetFS.ToString());
        }

        /// <summary>
        /// Acts only when the contents hold none of the bold or italic on/off codes and split into
        /// at least two non-empty parts on ContentSeparator. It then inserts BoldOff just before
        /// the first separator, so A&lt;sep&gt;B becomes A&lt;BoldOff&gt;&lt;sep&gt;B, while
        /// A&lt;sep&gt; splits into one part and is left unchanged.
        /// </summary>
        internal static void UpdateMTextWithBoldOffSpecifier(this MText mt)
        {
            var mTxt = mt.Contents;
            if (!mTxt.Contains(BaseChangeAction.BoldOn) && !mTxt.Contains(BaseChangeAction.BoldOff) &&
                !mTxt.Contains(BaseChangeAction.ItalicOn) && !mTxt.Contains(BaseChangeAction.ItalicOff))
            {
                var mTxtSplitted = mTxt.Split(new[] { BaseChangeAction.ContentSeparator }, StringSplitOptions.RemoveEmptyEntries);
                if (mTxtSplitted.Length > 1)
                {
                    var stacked = mTxt.IndexOf(BaseChangeAction.ContentSeparator);
                    if (-1 != stacked)
                        mt.Contents = mTxt.Insert(stacked, BaseChangeAction.BoldOff);
                }
            }
        }
        #endregion
    }

    /// <summary>
    /// Contract for one change applied to an MText. Execute gets the text and a map from entities
    /// to label info and returns a bool; InteractsWithQuadatorEditor is a flag that each action
    /// reports.
    /// </summary>
    internal interface IChangeAction
    {
        bool Execute(MText mt, Dictionary<Entity, AcMapLabelInfo> createdEntities);
        bool InteractsWithQuadatorEditor { get; }
    }


    /// <summary>
    /// Holds a drawing layer ObjectId together with a feature source resource identifier.
    /// </summary>
    internal struct TransitoryLayerInfo
    {
        public ObjectId LayerId;
        public MgResourceIdentifier FeatureSourceId;
    }

    /// <summary>
    /// Holds a map layer together with a layer definition string.
    /// </summary>
    internal struct ChangedFeatureLayerInfo
    {
        public AcMapLayer Layer;
        public string LayerDefinition;
    }

}
