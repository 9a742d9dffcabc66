using System;
using System.Data;
using System.Collections.Generic;
using Autodesk.Map.Metadata;

namespace Autodesk.Map.Metadata
{
    /// <summary>
    /// Base for pluggable metadata stores. Instances are created by reflection in
    /// MetadataProviderManager, so a subclass needs a public parameterless constructor. It must be
    /// named MetadataProvider in the "&lt;assembly name&gt;.Common" namespace of its own assembly.
    /// Callers receive it only after AttachConnection has run.
    /// </summary>
    public abstract class MetadataProvider
    {
        /// <summary>
        /// Filled by MetadataProviderManager before AttachConnection is called. It always contains
        /// the "MetadataProvider" key naming the provider assembly. Any other keys are whatever the
        /// concrete provider expects to read when connecting.
        /// </summary>
        public Dictionary<String, String> _configuration;

        /// <summary>
        /// Subclasses of MetadataProvider should provide a constructor no
        /// arguments, and set _configuration to the configuration dictionary
        /// before calling this function so that the AttachConnection() function
        /// can use it.
        /// </summary>
        public abstract void AttachConnection();


        /// <summary>
        /// Get one layer's metadata
        /// </summary>
        /// <param name="layerName"></param>
        public abstract void GetLayerDescriptionRecord(string layerName, string layerSpecId, out string layerFilePath, out IEntityMetadataRecord record);

        /// <summary>
        /// Get the specified metadata element record for a layer.
        /// </summary>
        /// <returns>null if the record does not exist.</returns>
        public abstract IMetadataRecord GetMetadataElement(string layerName,
                                                            Metadata_Element element);

        /// <summary>
        /// Get one field's metadata
        /// </summary>
        /// <param name="fieldName"></param>
        /// <param name="layerName"></param>
        /// <returns></returns>
        public abstract IEntityAttributeMetadataRecord GetFieldDescriptionRecord(String fieldName, string layerName, string layerSpecId);

        /// <summary>
        /// Get a list of all the synonyms for a layer.
        /// </summary>
        /// <param name="layerName"></param>
        /// <returns>DataTable with Objective Code, Language and Value columns.</returns>
        public abstract DataTable GetSynonyms(String layerName);

		/// <summary>
		/// Get a list of database layer descriptions that match a search filter.
		/// </summary>
		/// <returns>DataTable with LayerName and Description columns.</returns>
		public virtual DataTable GetLayers(String filter)
		{
			// A null search filter applies no extent or within/intersect restriction, so this
			// overload matches on the name filter alone. Subclasses only need to implement the
			// two-argument overload, and this call routes through it.
			return GetLayers(filter, null);
		}

		/// <summary>
		/// Get a list of database layer descriptions that match a MetadataSearchFilter.
		/// </summary>
		/// <param name="filter">filter for searching. if filter is "*" all layers are returned</param>
		/// <param name="searchFilter">object with extent and within/intersect filter options</param>
		/// <returns>DataTable with LayerName and Description columns.></returns>
		public abstract DataTable GetLayers(String filter, MetadataSearchFilter searchFilter);

        /// <summary>
        /// Overridden by the subclass to determine whether the specified metadata
        /// element is settable (i.e., not generated from the spatial data).
        /// </summary>
        /// <param name="metadataElement">Name of the metadata element of
        ///   interest</param>
        /// <param name="allowedValueList">If the element is explicitly
        ///   settable, this is the allowed value list</param>
        /// <param name="minimumInputOverride">If the element does not have a
        ///   database storage format, this is the minimum required value
        ///   used when writing a STD file from the database</param>
        public abstract bool? IsMetadataElementSettable(
            string metadataElement,
            out string allowedValueList,
            out string minimumInputOverride);

        #region Save JCT Data
        /// <summary>
        /// Get all the attributes
        /// </summary>
        /// <returns>A datatable containing the attribute details</returns>
        public DataTable GetAllAttributes()
        {
            // A null filter requests every attribute. This method is not virtual, so subclasses
            // change behaviour only through the abstract FilterDefinition overload.
            return GetAllAttributes(null);
        }

        /// <summary>
        /// Get all the attributes that match the given filter
        /// </summary>
        /// <param name="filter">Filter to use - can be null to get all the attributes</param>
        /// <returns>A datatable containing the attribute details</returns>
        public abstract System.Data.DataTable GetAllAttributes(FilterDefinition filter);

        /// <summary>
        /// Get all the attributes that match the given filter
        /// </summary>
        /// <param name="filter">Filter to use - can be null to get all the attributes</param>
        /// <param name="searchFilter">Search filter to use - can be null to get all the attributes</param>
        /// <returns>A datatable containing the attribute details</returns>
        public abstract System.Data.DataTable GetAllAttributes(FilterDefinition filter, MetadataSearchFilter searchFilter);
        #endregion
    }
}
