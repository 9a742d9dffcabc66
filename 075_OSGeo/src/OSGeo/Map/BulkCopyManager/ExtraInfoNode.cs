/*
 * Holds the data attached to one tree node in the bulk copy manager: its source and target names,
 * its path, whether it is new, its node type, a default value and a Join. It also carries two
 * parallel sets of schema objects, FDO schemas, classes and properties on one side, and a MapGuide
 * layer, class definition and property on the other. Every member is a plain get/set pass-through
 * with no validation, so any consistency between these fields is up to the callers.
 */
namespace OSGeo.Map.BulkCopyManager
{
    using System;
	using OSGeo.FDO.Expression;
    using OSGeo.FDO.Schema;
    using OSGeo.MapGuide;

	internal class ExtraInfoNode
	{
        /// <summary>
        /// Public field, the only member not wrapped in a property.
        /// </summary>
        public CopyManager.Join join;
		private string sourceName;
		private string targetName;
		/// <summary>
		/// The FDO schema object that this node refers to, exposed as Schema.
		/// </summary>
		private FeatureSchema featureSchema;
        /// <summary>
        /// The MapGuide layer that this node refers to; LayerClass and LayerProperty hold its class
        /// and property.
        /// </summary>
        private MgLayerBase layer;
		private ClassDefinition featureClass;
        private MgClassDefinition layerFeatureClass;
        private PropertyDefinition property;
        private MgPropertyDefinition layerProperty;
        /// <summary>
        /// The collections (Schemas, Classes, Properties) are stored separately from the single
        /// Schema, Class and Property objects; nothing here keeps them in sync.
        /// </summary>
        private FeatureSchemaCollection featureSchemaCollection;
        private ClassCollection featureClassCollection;
        private PropertyDefinitionCollection targetPropertyCollection;
        /// <summary>
        /// The default value stored for the node, exposed as DefaultValue; nothing in this class
        /// computes or checks it.
        /// </summary>
        private DataValue defaultValue;
        /// <summary>
        /// Without an assignment, this holds the NodeType member with value 0.
        /// </summary>
        private NodeType type;
        private string path;
        private bool isNew;
        /// <summary>
        /// Only isNew is set explicitly. Every reference field starts as null, so callers must
        /// expect null from any property they have not assigned.
        /// </summary>
        public ExtraInfoNode()
        {
            isNew = false;
        }
        public string Path
        {
            set
            {
                path = value;
            }
            get
            {
                return path;
            }
        }
        public bool IsNew
        {
            get
            {
                return isNew;
            }
            set
            {
                isNew = value;
            }
        }
		public string SourceName
		{
			set
			{
				sourceName = value;
			}
			get
			{
				return sourceName;
			}
		}
		public string TargetName
		{
			set
			{
				targetName = value;
			}
			get
			{
				return targetName;
			}
		}

		public FeatureSchema Schema
		{
			set
			{
				featureSchema = value;
			}
			get
			{
				return featureSchema;
			}
		}

        public MgLayerBase Layer
        {
            set
            {
                layer = value;
            }
            get
            {
                return layer;
            }
        }

		public  ClassDefinition Class
		{
			set
			{
				featureClass = value;
			}
			get
			{
				return featureClass;
			}
		}

        public MgClassDefinition LayerClass
        {
            set
            {
                layerFeatureClass = value;
            }
            get
            {
                return layerFeatureClass;
            }
        }

        public PropertyDefinition Property
        {
            set
            {
                property = value;
            }
            get
            {
                return property;
            }
        }

        public MgPropertyDefinition LayerProperty
        {
            set
            {
                layerProperty = value;
            }
            get
            {
                return layerProperty;
            }
        }

        public FeatureSchemaCollection Schemas
        {
            set
            {
                featureSchemaCollection = value;
            }
            get
            {
                return featureSchemaCollection;
            }
        }

        public ClassCollection Classes
        {
            set
            {
                featureClassCollection = value;
            }
            get
            {
                return featureClassCollection;
            }
        }

        public PropertyDefinitionCollection Properties
        {
            set
            {
                targetPropertyCollection = value;
            }
            get
            {
                return targetPropertyCollection;
            }
        }
        public DataValue DefaultValue
        {
            set
            {
                defaultValue = value;
            }
            get
            {
                return defaultValue;
            }
        }

        public NodeType Type
        {
            set
            {
                type = value;
            }
            get
            {
                return type;
            }
        }
	}
}
