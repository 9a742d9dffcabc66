using System.Runtime.InteropServices;

namespace Autodesk.Spatial.Studio.Fdo
{
    /// <summary>
    /// One condition row of a filter: the join word, NOT, brackets, and then property, operator and
    /// value as text.
    /// </summary>
    public class FilterCondition
    {
        public enum ConditionPropertyType
        {
            None = 0,				// No property type has been assigned
            NumberProperty = 1,		// The "property" is a number
            StringProperty = 2,		// The "property" is a string
            BooleanProperty = 3,	// The "property" is a boolean
            DateTimeProperty = 4 	// The property is a date time
        };

        /// <summary>
        /// Null is also possible as a value, since no constructor sets a default.
        /// </summary>
        string m_andOr;			// Empty string means it is first condition In the list or "And"/"Or"
        int m_openBrackets;	// Number of open brackets
        bool m_not;            // Is true if there is NOT operator before open brackets
        string m_property;     // Name of property
        /// <summary>
        /// When true, Property holds expression text rather than a plain property name.
        /// </summary>
        bool m_isExpression;   // Is true if it the property is an expression and not property
        string m_operator;     // Text of operator
        string m_value;        // Text of value operand
        int m_closeBrackets;		// Number of close brackets
        /// <summary>
        /// Starts as None, the default value zero, until a type is assigned.
        /// </summary>
        ConditionPropertyType m_propertyType; // Property type

        public string AndOr
        {
            get { return m_andOr; }
            set { m_andOr = value; }
        }
        public int OpenBrackets
        {
            get { return m_openBrackets; }
            set { m_openBrackets = value; }
        }
        public bool Not
        {
            get { return m_not; }
            set { m_not = value; }
        }
        public string Property
        {
            get { return m_property; }
            set { m_property = value; }
        }
        public ConditionPropertyType PropertyType
        {
            get { return m_propertyType; }
            set { m_propertyType = value; }
        }
        public bool IsExpression
        {
            get { return m_isExpression; }
            set { m_isExpression = value; }
        }
        public string Operator
        {
            get { return m_operator; }
            set { m_operator = value; }
        }
        public string Value
        {
            get { return m_value; }
            set { m_value = value; }
        }
        public int CloseBrackets
        {
            get { return m_closeBrackets; }
            set { m_closeBrackets = value; }
        }
    }
}
