/*
 * Holds one property name and value pair with two flags, as a plain settable record with no
 * behavior beyond storage.
 */
namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    public class SearchableCsProperty
    {
        public SearchableCsProperty()
        {
                // New instances start with empty strings rather than null, and both flags true
                // until a caller clears them.
                PropertyName = "";
                PropertyValue = "";
                Searchable = true;
                Visible = true;
        }
        public string PropertyName
        {
            get;
            set;
        }
        public string PropertyValue
        {
            get;
            set;
        }
        public bool Searchable
        {
            get;
            set;
        }
        public bool Visible
        {
            get;
            set;
        }


    }
}
