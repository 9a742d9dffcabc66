using System;
using System.Collections;

namespace Autodesk.Gis.Map.Workflow.ComponentModel
{
    /// <summary>
    /// Represents property-level attribute that is used to identify compatibility of bindings for name binding in name mode.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = true)]
    public class BindingRulesAttribute : Attribute
    {
        /* ---BindingRulesAttribute for allowing relationships between workflow data types. ----
         *  A property may bind to another property of the same type, or to a
         *  compatible derived type as long as they're in the same category, or are "Any".
         */

        #region Fields
        private Type _type;

        /// <summary>
        /// Compared with ordinal string equality, so categories have to match exactly in spelling
        /// and case.
        /// </summary>
        private string _category;

        private bool _isIdentifier = true;
        #endregion Fields

        #region Constructors
        /// <summary>
        /// This Constructor is for the most general case, isIdentifier will be true by default.
        /// </summary>
        public BindingRulesAttribute(Type t, string cat)
        {
            _type = t;
            _category = cat;
        }

        /// <summary>
        /// This Constructor is to allow you to specify if the BindingRule
        ///  needs to be identified as a special type of reference object.
        /// For example, A Layer Binding Token to be specified to bind to a GetLayer Activity,
        /// which takes the layer name as a string. 
        /// </summary>
        /// <param name="t">Type</param>
        /// <param name="cat">Category</param>
        /// <param name="isIdentifier">Indicates whether given BindingRule needs to be identified as a UI Design-time Reference object for a server-run-time object.</param>
        public BindingRulesAttribute(Type t, string cat, bool isIdentifier)
        {
            _type = t;
            _category = cat;
            _isIdentifier = isIdentifier;
        }

        /// <summary>
        /// The form 066's activities write, with the category in an array: its first entry is the category.
        /// </summary>
        public BindingRulesAttribute(Type t, string[] cats)
            : this(t, cats[0])
        {
        }

        public BindingRulesAttribute(Type t, string[] cats, bool isIdentifier)
            : this(t, cats[0], isIdentifier)
        {
        }
        #endregion Constructors

        #region CanBindTo
        /// <summary>
        /// Indicates whether this binding rule can bind to the given rule.
        /// A rule is "Any" if its category is the "Any Category" category.
        /// </summary>
        public virtual bool CanBindTo(BindingRulesAttribute brAttr, object propertyValue)
        {
            // If either rule lacks a type or a category, the two rules never bind.
            if ((brAttr == null) || this._type == null || brAttr.Type == null || string.IsNullOrEmpty(this._category) || string.IsNullOrEmpty(brAttr.Category))
            {
                return false;
            }
            // The types must be compatible: the target type must be assignable to this type or
            // derive from it, or propertyValue must be a collection holding an element of this
            // type.
            if (!this._type.IsAssignableFrom(brAttr.Type) && !isEnumerable( propertyValue ) && !brAttr.Type.IsSubclassOf(this._type))
            {
                return false;
            }
            // The "Any Category" on either side matches every category, but only after the type
            // check has passed.
            if (this._category == BindingCategory.AnyCategory || brAttr.Category == BindingCategory.AnyCategory)
            {
                return true; 
            }
            if (this._category != brAttr.Category)
            {
                return false;
            }
            return true;
		}

        /// <summary>
        /// Returns true on the first element whose exact type is _type or derives from it; a null
        /// value, a non-collection or an empty collection gives false.
        /// </summary>
        private bool isEnumerable( object propertyValue )
        {
            if ( propertyValue is IEnumerable )
            {
                foreach ( Object var in (IEnumerable)propertyValue )
                {
                    // A null element is skipped, because GetType is called on each element.
                    if ( var != null && ( var.GetType() == this._type || var.GetType().IsSubclassOf(this._type) ) )
                    {
                        return true ;
                    }
                }
            }
            return false;
        }
        #endregion CanBindTo

        #region Properties
        /// <summary>
        /// Gets the fully qualified type-name associated with this attribute's rule.
        /// </summary>
        public Type Type
        {
            get
            {
                return _type;
            }
        }

        /// <summary>
        /// Gets or sets the user-bindable category assigned to this attribute's rule.
        /// </summary>
        public string Category
        {
            get
            {
                return _category;
            }
            set
            {
                _category = value;
            }
        }

        /// <summary>
        /// Gets whether this binding-rule attribute is considered to be an identifier.
        /// The UI activity editor uses this value to associate a client-side object
        /// with a server-side object.
        /// </summary>
        public bool IsIdentifier
        {
            get
            {
                return _isIdentifier;
            }
        }
        #endregion Properties
    }

    /// <summary>
    /// Represents a set of string constants that identify predefined categories for binding-rule attributes.
    /// </summary>
    public class BindingCategory
    {
        /// <summary>
        /// These strings are compared with Category in CanBindTo, so changing a value stops
        /// matching any attribute that uses the old text.
        /// </summary>
        public const string AnyCategory = "Any Category";
        public const string Layer = "Layer";
        public const string Group = "Group";
        public const string RootGroup = "Root Group";
        public const string Map = "Map";
        public const string FeatureClass = "Feature Class";
        public const string SelectionSet = "Selection Set";
        public const string ConnectionId = "Connection ID";
        public const string LayerFileName = ".Layer File Name";
        public const string DoubleDigital = "Double-Precision Digital";
        public const string WorkflowFile = "Workflow File Path";
        public const string Extent = "Extent";
        public const string Layout = "Layout";
        public const string ObjectId = "ObjectId";
        public const string GeometryProperty = "Geometry Property";
    }
}
