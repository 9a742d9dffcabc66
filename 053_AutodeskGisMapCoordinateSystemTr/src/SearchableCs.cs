using System;
using System.Collections.Generic;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    /// <summary>
    /// A class representing a searchable coordinate system which is configurable.
    /// A searchable coordinate system supports a set of properties whose values
    /// can be used in searching and filtering.
    /// </summary>
    public class SearchableCs : Dictionary<string, SearchableCsProperty>, IEquatable<SearchableCs>
    {
        #region private member variables
        /// <summary>
        /// The dialog that owns this coordinate system
        /// </summary>
        private TrackerWindow m_Owner;
        #endregion

        #region ctor
        /// <summary>
        /// Constructor to create a searchable coordinate system with the default set
        /// of properties.
        /// </summary>
        public SearchableCs()
            :
            base()
        {
            //
            // Add the default properties and their visibility attributes.
            //
            AddProperty(
                Properties.Resource.PropertyCode,
                true,
                true);

            // Both default properties start searchable and visible, so a list search matches on
            // either the code or the description.
            AddProperty(
                Properties.Resource.PropertyDescription,
                true,
                true);
        }
        #endregion

        #region AddProperty
        /// <summary>
        /// Add a property to a <see cref="SearchableCs"/>
        /// </summary>
        /// <param name="sPropertyName">Name of property</param>
        /// <param name="bSearchable">True if property is searchable</param>
        /// <param name="bVisible">True if property is visible</param>
        public void AddProperty(string sPropertyName, bool bSearchable, bool bVisible)
        {
            // Dictionary.Add throws on a duplicate name, so each property name can be added only
            // once per instance.
            Add(sPropertyName,
                new SearchableCsProperty()
                {
                    PropertyName = sPropertyName,
                    PropertyValue = "",
                    Searchable = bSearchable,
                    Visible = bVisible
                });
        }
        #endregion

        #region GetProperty
        /// <summary>
        /// Get a property value from the <see cref="SearchableCs"/>
        /// </summary>
        /// <param name="sPropertyName"></param>
        /// <returns>Returns the property value</returns>
        public string GetProperty(string sPropertyName)
        {
            SearchableCsProperty property;

            if (TryGetValue(sPropertyName, out property))
            {
                return property.PropertyValue;
            }

            // An unknown property name reads as an empty string, never null, so callers can take
            // .Length or call ToLower without a null check.
            return "";
        }
        #endregion

        #region SetProperty
        /// <summary>
        /// Set the value of a property in the <see cref="SearchableCs"/>
        /// </summary>
        /// <param name="sPropertyName">Name of the property to set</param>
        /// <param name="sValue">Value of the property</param>
        public void SetProperty(string sPropertyName, string sValue)
        {
            SearchableCsProperty property;

            // Setting an unknown property name is silently ignored; it never adds a new entry.
            if (TryGetValue(sPropertyName, out property))
            {
                property.PropertyValue = sValue;
            }
        }
        #endregion

        #region Public properties
        /// <summary>
        /// Reference to the dialog that owns this coordinate
        /// </summary>
        public TrackerWindow Owner
        {
            set { m_Owner = value; }
            get { return m_Owner; }
        }

        /// <summary>
        /// Code representing the coordinate system
        /// </summary>
        public string Code
        {
            set
            {
                SetProperty(Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.PropertyCode, value);
            }
            get
            {
                return GetProperty(Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.PropertyCode);
            }
        }

        /// <summary>
        /// Description of the coordinate system
        /// </summary>
        public string Description
        {
            set
            {
                SetProperty(Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.PropertyDescription, value);
            }
            get
            {
                return GetProperty(Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.PropertyDescription);
            }
        }
        #endregion

        /// <summary>
        /// Checks equality of a coordinate system. If ListCSs is being searched then this method
        /// returns true if enabled properties contain the specified value.
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public bool Equals(SearchableCs other)
        {
            //
            // If we are searching the list then use a different method to check
            // equality.
            //
            if (m_Owner != null && m_Owner.IsListCsBeingSearched)
            {
                // In search mode equality means "matches the search text": other holds the typed
                // text, and any searchable property of this that contains it, ignoring case,
                // counts as a match. For example, a code of "UTM83-10" matches "utm".
                foreach (var property in this)
                {
                    //
                    // If the property is searchable.
                    //
                    if (property.Value.Searchable)
                    {
                        // An empty search value in other is skipped, so a probe with no text never
                        // matches anything.
                        if ((other.GetProperty(property.Key).Length > 0) &&
                            (this.GetProperty(property.Key).ToLower().Contains(
                                other.GetProperty(property.Key).ToLower())))
                        {
                            return true;
                        }
                    }
                }

                return false;
            }

            // Outside search mode two systems are equal when their codes match exactly, so case
            // counts here even though GetHashCode lowercases the code.
            return this.Code == other.Code;
        }

        public override bool Equals(object other)
        {
            if (other == null)
            {
                return base.Equals(other);
            }

            // The placeholder WPF passes for a container whose item has gone is never equal to a
            // real system, and it is refused before the type check would throw.
            if (other.ToString().Equals("{DisconnectedItem}"))
            {
                return false;
            }

            if (!(other is SearchableCs))
            {
                // Comparing with any other non-null type throws instead of returning false.
                throw new InvalidCastException();
            }

            return this.Equals(other as SearchableCs);
        }

        public override int GetHashCode()
        {
            // The hash is taken from the lowercased code, so codes differing only in case land in
            // the same bucket and the exact-code comparison then decides equality.
            return GetProperty(Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties.Resource.PropertyCode).ToLower().GetHashCode();
        }
    }
}
