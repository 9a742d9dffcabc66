/*
 * Imports FDO feature schemas from an XML file into a DataStore item; every visit method except
 * VisitDataStore just returns false. The file is read at low error tolerance, and if FDO throws,
 * it is read again at very low tolerance. When a tracking object is passed, schemas are checked
 * against the provider and the first read's error chain is recorded as skipped elements. On
 * success, geometric properties may be bound to the first spatial context, and each schema becomes
 * a Schema item under the store.
 */
using System;
using System.Text;
using OSGeo.FDO.Schema;
using OSGeo.FDO.Xml;
using OSGeo.FDO.Common;
using OSGeo.FDO.Providers.Rdbms.Override;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    class ImportXMLVisitor: IVisitor
    {
        /// <summary>
        /// The store most recently visited.
        /// </summary>
        private Item _target = null;

        public Item Target
        {
            get { return _target; }
        }

        /// <summary>
        /// Returns a fresh visitor with no target.
        /// </summary>
        public IVisitor Clone()
        {
            return new ImportXMLVisitor();
        }

        /// <summary>
        /// args[0] is the file name and an optional args[1] is an ImportSchemasTracking. Returns
        /// true when schemas were added to the store.
        /// </summary>
        public bool VisitDataStore(DataStore store, OperatorMode mode, params object[] args)
        {
            try
            {
                _target = store;
                string fileName = (string)(args[0]);
                FeatureSchemaCollection col = new FeatureSchemaCollection(null);
                XmlFlags flg = new XmlFlags();
                flg.Errorlevel = XmlFlags.ErrorLevel.ErrorLevel_Low;
                System.Exception iniException = null;
                try
                {
                    col.ReadXml(fileName, flg);
                }
                catch (OSGeo.FDO.Common.Exception exception)
                {
                    iniException = exception;
                }
                // The retry uses a new collection so nothing from the failed read remains. A
                // failure on this second read goes to the outer catch.
                if (iniException != null)// the first time read failed
                {
                    flg.Errorlevel = XmlFlags.ErrorLevel.ErrorLevel_VeryLow;
                    col = new FeatureSchemaCollection(null);
                    col.ReadXml(fileName, flg);
                }
                bool helper = true;
                // Without tracking args, the import goes ahead with no provider check.
                if (args.Length > 1)
                {
                    ImportSchemasTracking helperArgs = (ImportSchemasTracking)(args[1]);
                    SchemaEditorForm.ProviderCapabilities.CheckLoadingSchemas(col, helperArgs);
                    if (iniException != null)
                    {
                        String header = LocalizedStrings.GetString("ImportSchemas.SkippedElements");
                        helperArgs.AddMessage(header);
                        // Walks the inner-exception chain: an exception with one inner exception
                        // adds two messages after the header.
                        for (System.Exception exception = iniException; exception != null; exception = exception.InnerException)
                        {
                            helperArgs.AddMessage(exception.Message);
                        }
                    }
                    // Any error code other than eOk stops the import, and false is returned.
                    helper = helperArgs.ErrorCode == ImportSchemasErrorCode.eOk;
                }
                if (helper)
                {
                    String[] info = SchemaEditorForm.Instance().SpatialContext;
                    if (info != null)
                    {
                        // Runs only when the first spatial context entry does not start with the
                        // '\0' character. Every geometric property in every imported class is then
                        // bound to that entry.
                        if (info.Length>0 && info[0][0]!=0)
                        {
                            foreach (FeatureSchema sc in col)
                            {
                                foreach (ClassDefinition cls in sc.Classes)
                                {
                                    foreach (PropertyDefinition pDef in cls.Properties)
                                    {
                                        GeometricPropertyDefinition gPro = pDef as GeometricPropertyDefinition;
                                        if (gPro != null)
                                            gPro.SpatialContextAssociation = info[0];
                                    }
                                }
                            }
                        }
                    }
                    foreach (FeatureSchema fSchema in col)
                    {
                        // Each FDO schema is wrapped in a new Schema item with the store as its
                        // parent.
                        new Schema((Item)store, fSchema, null, false);
                    }
                }
                return helper;
            }
            catch (OSGeo.FDO.Common.Exception exception)
            {
                // FDO exceptions are rethrown as ErrorException, keeping only the message.
                throw new ErrorException(exception.Message);
            }
        }

        public bool VisitFeatureClass( FeatureClass feature, OperatorMode mode, params object[] args )
        {
            return false;
        }

        public bool VisitFileBasedProvider( FileBasedProvider provider, OperatorMode mode, params object[] args )
        {
            return false;
        }

        public bool VisitProperty( Property property, OperatorMode mode, params object[] args )
        {
            return false;
        }

        public bool VisitRDBMSProvider( RDBMSProvider provider, OperatorMode mode, params object[] args )
        {
            return false;
        }

        public bool VisitSchema( Schema schema, OperatorMode mode, params object[] args )
        {
            return false;
        }

        public bool VisitSchemaFile( SchemaFile file, OperatorMode mode, params object[] args )
        {
            return false;
        }

        public bool VisitService( Service service, OperatorMode mode, params object[] args )
        {
            return false;
        }

        public bool VisitSchemaFileHome(SchemaFileHome home, OperatorMode mode, params object[] args)
        {
            return false;
        }
    }
}
