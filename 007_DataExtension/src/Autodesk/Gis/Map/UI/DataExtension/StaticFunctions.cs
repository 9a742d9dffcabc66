using System;
using System.Collections;
using System.Linq;
using Autodesk.Gis.GeoSpatialPlatform.UI;
using OSGeo.FDO.ClientServices;
using OSGeo.FDO.Commands;
using OSGeo.FDO.Commands.Schema;
using OSGeo.FDO.Connections;
using OSGeo.FDO.Schema;
using FS = Autodesk.Gis.ObjectModels.FeatureSource;

namespace Autodesk.Gis.Map.UI.DataExtension
{
    /// <summary>
    /// The join dialog's reads and writes of a feature source's extensions: the primary class an
    /// extension extends ("schema:class" in its FeatureClass), the joins (attribute relates) with their
    /// secondary class (its feature source's resource id and "schema:class"), key pairs, join kind and
    /// cardinality, and the feature data classes behind them.
    /// </summary>
    internal static class StaticFunctions
    {
        /// <summary>The extension of that name of the feature source, added (extending no class yet)
        /// when the feature source has none; null when there is no such feature source.</summary>
        public static unsafe MdfModel.Extension* AddStaticExtensionIfNeccessary(string featureSource, string extensionName)
        {
            FS.FeatureSource model = NativeMethods.GetFeatureSource(featureSource);
            if (model == null || string.IsNullOrEmpty(extensionName))
                return null;
            FS.Extension extension = model.Extensions.FirstOrDefault(e => e.Name == extensionName);
            if (extension == null)
                model.Extensions.Add(extension = new FS.Extension { Name = extensionName });
            return (MdfModel.Extension*)MdfModel.Cells.Of(extension);
        }

        private static DataTableDataName ClassName(string featureSource, string qualifiedClass)
        {
            if (string.IsNullOrEmpty(qualifiedClass))
                return null;
            int colon = qualifiedClass.IndexOf(':');
            return new FeatureClassDataName(featureSource, colon < 0 ? "" : qualifiedClass.Substring(0, colon), qualifiedClass.Substring(colon + 1));
        }

        public static unsafe DataTableDataName GetPrimaryJoinTable(string featureSource, MdfModel.Extension* pExtension)
        {
            return pExtension == null ? null : ClassName(featureSource, pExtension->Model.FeatureClass);
        }

        public static unsafe DataTableDataName GetSecondaryJoinTable(MdfModel.Extension* pExtension, string joinName)
        {
            MdfModel.AttributeRelate* relate = Module1.FindAttributeRelate(pExtension, joinName);
            if (relate == null)
                return null;
            return ClassName(new OSGeo.MapGuide.MgResourceIdentifier(relate->Model.ResourceId).GetName(), relate->Model.AttributeClass);
        }

        public static unsafe ArrayList GetCurrentGridPairs(MdfModel.Extension* pExtension, string joinName)
        {
            return Module1.GetJoinedAttributes(pExtension, joinName);
        }

        public static unsafe MdfModel.AttributeRelate* GetAttributeRelate(MdfModel.Extension* pExtension, string joinName)
        {
            return Module1.FindAttributeRelate(pExtension, joinName);
        }

        public static unsafe MdfModel.AttributeRelate.RelateType AttributeRelateGetRelateType(MdfModel.AttributeRelate* relate)
        {
            return (MdfModel.AttributeRelate.RelateType)relate->Model.RelateType;
        }

        public static unsafe bool AttributeRelateGetIsOneToOne(MdfModel.AttributeRelate* relate)
        {
            return relate->Model.ForceOneToOne;
        }

        /// <summary>The class a join starts from: the extension's feature class, by its name.</summary>
        public static unsafe ClassDefinitionDictionary GetPrimaryClasses(string featureSource, MdfModel.Extension* pExtension, string joinName)
        {
            ClassDefinitionDictionary classes = new ClassDefinitionDictionary();
            DataTableDataName primary = GetPrimaryJoinTable(featureSource, pExtension);
            ClassDefinition primaryClass = primary == null ? null : GetJoinSecondaryClass(featureSource, primary.Schema, primary.DataTable);
            if (primaryClass != null)
                classes.Add(primaryClass.Name, primaryClass);
            return classes;
        }

        /// <summary>The class definition as the feature source's provider describes it; null when the
        /// feature source, its schema or the class is not there.</summary>
        public static ClassDefinition GetJoinSecondaryClass(string featureSource, string schema, string className)
        {
            FS.FeatureSource model = NativeMethods.GetFeatureSource(featureSource);
            if (model == null)
                return null;
            IConnection connection = FeatureAccessManager.GetConnectionManager().CreateConnection(model.Provider);
            connection.ConnectionString = string.Join(";", model.Parameters.Select(p => p.Name + "=" + p.Value));
            connection.Open();
            try
            {
                IDescribeSchema describe = (IDescribeSchema)connection.CreateCommand(CommandType.CommandType_DescribeSchema);
                foreach (FeatureSchema featureSchema in describe.Execute())
                    if (string.IsNullOrEmpty(schema) || featureSchema.Name == schema)
                        foreach (ClassDefinition classDefinition in featureSchema.Classes)
                            if (classDefinition.Name == className)
                                return classDefinition;
                return null;
            }
            finally
            {
                connection.Close();
            }
        }

        /// <summary>Whether the feature source's extensions can be changed: it is in the library and
        /// its connection is not read-only.</summary>
        public static bool IsEditable(string featureSource)
        {
            FS.FeatureSource model = NativeMethods.GetFeatureSource(featureSource);
            return model != null && !model.Parameters.Any(p => string.Equals(p.Name, "ReadOnly", StringComparison.OrdinalIgnoreCase)
                                                              && string.Equals(p.Value, "TRUE", StringComparison.OrdinalIgnoreCase));
        }
    }
}
