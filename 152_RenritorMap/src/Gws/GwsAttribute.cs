using System;
using System.Collections.Generic;
using MapInterface;
using System.Globalization;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// Represents a single GWS attribute.
    /// </summary>
    /// <remarks>Not to be used outside GWS functionality.</remarks>
    public class GwsAttribute
    {
        /// <summary>
        /// Initializes a new instance of GwsAttribute with a string value.
        /// </summary>
        /// <param name="dataColumn">The name of the column to use for this attribute.</param>
        /// <param name="dataValue">The value of this attribute.</param>
        /// <param name="isInternal">true, if this attribute is intenally defined, false if it is user defibed.
        /// Will be determined by the attribute's leadin underscore anyway (two leading underscores determine internal use).
        /// Sparingly used with literal values only.</param>
        internal GwsAttribute(string dataColumn, // not localizable
                              string dataValue,
                              bool isInternal)
        {
            // The value is stored as given; no parsing happens, so DataValueDouble returns NaN for
            // any attribute built here.
            initialize(NativeEntity.NativeDataType.eCharDataType, dataColumn, dataValue, isInternal);
        }

        /// <summary>
        /// Initializes a new instance of GwsAttribute with a string value.
        /// </summary>
        /// <param name="dataColumn">The name of the column to use for this attribute.</param>
        /// <param name="dataValue">The value of this attribute.</param>
        /// <param name="isInternal">true, if this attribute is intenally defined, false if it is user defibed.
        /// Will be determined by the attribute's leadin underscore anyway (two leading underscores determine internal use).
        /// Sparingly used with literal values only.</param>
        internal GwsAttribute(string dataColumn, // not localizable
                              double dataValue,
                              bool isInternal)
        {
            // Invariant culture keeps the decimal point fixed, so DataValueDouble can parse the
            // text back regardless of the user's locale; for example 1.5 is stored as "1.5", never
            // "1,5".
            initialize(NativeEntity.NativeDataType.eDoubleDataType, dataColumn, dataValue.ToString(CultureInfo.InvariantCulture), isInternal);
        }

        // Currently not localizable: internally defined attributes are not to be localized anyway!
        internal bool Internal
        {
            get { return m_internal; }
        }

        // Currently not localizable: no proper method so far.
        /// <summary>
        /// The name of the column to use for this attribute.
        /// </summary>
        public string DataColumn
        {
            get { return m_dataColumn; }
        }

        // Currently not localizable: no proper method so far.
        /// <summary>
        /// The value of this attribute.
        /// </summary>
        public string DataValue
        {
            get { return m_dataValue; }
        }

        // Currently not localizable: no proper method so far.
        /// <summary>
        /// The numeric value of this attribute.
        /// </summary>
        /// <remarks>
        /// Returns NaN if the attribute's value is not numeric.
        /// </remarks>
        public double DataValueDouble
        {
            get
            {
                // Only attributes created with a double or single data type are parsed; a null
                // value or a string-typed attribute yields NaN even if its text looks numeric.
                if (null != m_dataValue &&
                    (NativeEntity.NativeDataType.eDoubleDataType == m_dataType || NativeEntity.NativeDataType.eSingleDataType == m_dataType))
                {
                    try
                    {
                        // Parsing uses the same invariant culture as the double constructor, so a
                        // stored value round-trips without locale drift.
                        return Convert.ToDouble(m_dataValue, CultureInfo.InvariantCulture);
                    }
                    catch (OverflowException)
                    {
                        return double.NaN;
                    }
                    catch (FormatException)
                    {
                        return double.NaN;
                    }
                }
                else
                {
                    return double.NaN;
                }
            }
        }

        /// <summary>
        /// The last parameter is stored as the Internal flag: true marks the attribute as internal,
        /// whatever the parameter's name suggests.
        /// </summary>
        private void initialize(NativeEntity.NativeDataType dataType,
                                string dataColumn,
                                string dataValue,
                                bool isUser)
        {
            m_internal = isUser;
            m_dataType = dataType;
            m_dataColumn = dataColumn;
            m_dataValue = dataValue;
        }

        private bool m_internal;
        private NativeEntity.NativeDataType m_dataType;
        private string m_dataColumn;
        private string m_dataValue;
    }

    /// <summary>
    /// Manages renritor geometries with associated attributes.
    /// </summary>
    /// <remarks>
    /// The reason for this object is supering AutoCAD objects with attributes.
    /// </remarks>
    public class GwsRenritorGeometryAttributes
    {
        /// <summary>
        /// Creates instances of RenritorGeometryAttributes from a given dbObject.
        /// </summary>
        /// <param name="dbObject">A DB object on which the conversions are based.</param>
        /// <returns>An instance of GwsRenritorGeometryAttributes.</returns>
        public static GwsRenritorGeometryAttributes Create(Autodesk.AutoCAD.DatabaseServices.DBObject dbObject)
        {
            Renritor.GeometryConverter.API.IConverter converter = null;
            Renritor.Graphic.Geometry geometry = null;
            List<GwsAttribute> attributes = null;
            GwsRenritorGeometryAttributes returnValue = null;
            Autodesk.AutoCAD.DatabaseServices.DBPoint point = null;
            GwsAttribute attribute = null;
            Autodesk.AutoCAD.DatabaseServices.BlockReference block = null;
            GwsAttribute attrBlock = null;
            Autodesk.AutoCAD.DatabaseServices.MText mtext = null;
            Autodesk.AutoCAD.DatabaseServices.DBText text = null;

            // A new CAD converter is requested on every call; nothing is cached between calls.
            converter = GeometryConverter.Factory.GeometryConverterFactory.Instance.CreateConverter(GeometryConverter.Factory.GeometryConverterFactory.ConverterType.Cad);

            // The cast yields null when the converted object is not a Graphic.Geometry; the result
            // is still built with that null geometry.
            geometry = converter.ConvertFrom(dbObject) as Renritor.Graphic.Geometry;
            attributes = new List<GwsAttribute>();

            // Exact type comparison is used, so subclasses of these entity types fall through and
            // get an empty attribute list.
            if (typeof(Autodesk.AutoCAD.DatabaseServices.DBPoint) == dbObject.GetType())
            {
                point = (Autodesk.AutoCAD.DatabaseServices.DBPoint)dbObject;
                // ORIENTATION is stored as a double, so it travels through the invariant-culture
                // string form.
                attribute = new GwsAttribute("ORIENTATION", point.EcsRotation, false);
                attributes.Add(attribute);
            }
            else if (typeof(Autodesk.AutoCAD.DatabaseServices.BlockReference) == dbObject.GetType())
            {
                block = (Autodesk.AutoCAD.DatabaseServices.BlockReference)dbObject;
                attrBlock = new GwsAttribute("ORIENTATION", block.Rotation, false);
                attributes.Add(attrBlock);
            }
            else if (typeof(Autodesk.AutoCAD.DatabaseServices.MText) == dbObject.GetType())
            {
                mtext = (Autodesk.AutoCAD.DatabaseServices.MText)dbObject;

                // The label branches replace the empty list with one holding orientation, text and
                // two alignment attributes.
                attributes = CreateLabelAttributes(mtext.Location, mtext.Rotation, mtext.Contents, mtext.Attachment);
            }
            else if (typeof(Autodesk.AutoCAD.DatabaseServices.DBText) == dbObject.GetType())
            {
                text = (Autodesk.AutoCAD.DatabaseServices.DBText)dbObject;

                attributes = CreateLabelAttributes(text.Position, text.Rotation, text.TextString, text.Justify);
            }
            
            // The geometry and the attribute list are stored by reference, so later changes to the
            // list show through GwsAttributes.
            returnValue = new GwsRenritorGeometryAttributes(geometry, attributes);

            return returnValue;
        }

        /// <summary>
        /// The underlying geometry object.
        /// </summary>
        public Renritor.Graphic.Geometry Geometry
        {
            get { return m_geometry; }
        }

        /// <summary>
        /// The attributes to write to GWS.
        /// </summary>
        public List<GwsAttribute> GwsAttributes
        {
            get { return m_gwsAttributes; }
        }

        internal GwsRenritorGeometryAttributes(Renritor.Graphic.Geometry geometry, // not localizable
                                               List<GwsAttribute> attributes)
        {
            m_geometry = geometry;
            m_gwsAttributes = attributes;
        }

        /// <summary>
        /// Builds attributes in a fixed order: ORIENTATION, LABEL_TEXT, HORIZONTAL_ALIGNMENT,
        /// VERTICAL_ALIGNMENT. The position argument is accepted but not used.
        /// </summary>
        private static List<GwsAttribute> CreateLabelAttributes(System.ValueType pos,
                                                                double rot,
                                                                string text,
                                                                Autodesk.AutoCAD.DatabaseServices.AttachmentPoint attach)
        {
            List<GwsAttribute> returnValue = null;
            GwsAttribute attributeOrientation = null;
            GwsAttribute attributeText = null;

            returnValue = new List<GwsAttribute>();
            attributeOrientation = new GwsAttribute("ORIENTATION", rot, false);

            returnValue.Add(attributeOrientation);

            attributeText = new GwsAttribute("LABEL_TEXT", text, false);
            returnValue.Add(attributeText);

            string halign;
            string valign;
            halign = null;
            valign = null;

            // The alignment strings start as null and are filled in by the helper from the
            // attachment point.
            MapTextHelper.GetRenritorAlignment(attach, ref halign, ref valign);

            // The alignments are flagged internal, so GwsAutoCadFeatureInfo keeps them apart from
            // the user-visible attributes.
            returnValue.Add(new GwsAttribute("HORIZONTAL_ALIGNMENT", halign, true));
            returnValue.Add(new GwsAttribute("VERTICAL_ALIGNMENT", valign, true));

            return returnValue;
        }

        private Renritor.Graphic.Geometry m_geometry;
        private List<GwsAttribute> m_gwsAttributes;
    }

    /// <summary>
    /// This class bundles all information that might ever be interssting about GWS classes.
    /// </summary>
    public class GwsClassAttributes
    {
        /// <summary>
        /// True, if this class has elevation capabilities.
        /// </summary>
        public bool HasElevation
        {
            get { return m_hasElevation; }
        }

        private string m_layerFormat;
        private bool m_hasElevation;
        private System.Collections.Specialized.StringCollection m_attributes;
    }

    /// <summary>
    /// Implements equality comparing of DataStoreConnection objects.
    /// </summary>
    public class GwsDataStoreConnectionComparer : IEqualityComparer<GwsDataStoreConnection>
    {
        /// <summary>
        /// Compares two GwsDataStoreConnection objects for equality using the reference comparison.
        /// </summary>
        /// <param name="first">The first object to compare.</param>
        /// <param name="second">The second object to compare.</param>
        /// <returns>true, if the given objects are equeal, false if not.</returns>
        /// <remarks>
        /// That basically prevents from futher comparing necessity.
        /// </remarks>
        public virtual bool Equals(GwsDataStoreConnection first,
                                   GwsDataStoreConnection second)
        {
            // Two nulls count as equal, while a null and a non-null never do.
            if (null == first)
            {
                if (null == second)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            else if (null == second)
            {
                return false;
            }
            else
            {
                // Unless an equality operator is defined for the type, this compares references,
                // so two distinct connections with the same identifier count as different.
                return first == second;
            }
        }

        /// <summary>
        /// Returns the hash code for a given GwsDataStoreConnection object by means of an identifying property.
        /// </summary>
        /// <param name="object">The object for which the hash code has to be retrieved.</param>
        /// <returns>The hash code for the given GwsDataStoreConnection object.</returns>
        /// <remarks>
        /// As an instance in itself identifies the object in this very implementation, this is an easy task.
        /// </remarks>
        public virtual int GetHashCode(GwsDataStoreConnection @object)
        {
            // Null hashes to 0, which matches Equals treating two nulls as equal.
            if (null == @object)
            {
                return 0;
            }
            else
            {
                // Hashing by Identifier stays consistent with Equals: equal references share an
                // identifier, so they share a hash code.
                return @object.Identifier.GetHashCode();
            }
        }
    }
}
