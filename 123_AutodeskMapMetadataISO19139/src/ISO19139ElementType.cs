using System;
using Autodesk.Map.Metadata.Common;

namespace Autodesk.Map.Metadata.ISO19139
{
    /// <summary>
    /// ISO19139ElementType is the new definition for DescriptorType in element.xml
    /// </summary>
    public enum ISO19139ElementType
    {
        /// <summary>
        /// CharacterString
        /// </summary>
        ISO19139_CharacterString,

        /// <summary>
        /// CodeList
        /// </summary>
        ISO19139_CodeList,

        /// <summary>
        /// Enumeration
        /// </summary>
        ISO19139_Enumeration,

        /// <summary>
        /// Integer
        /// </summary>
        ISO19139_Integer,

        /// <summary>
        /// Double
        /// </summary>
        ISO19139_Double,

        /// <summary>
        /// Decimal
        /// </summary>
        ISO19139_Decimal,

        /// <summary>
        /// Boolean
        /// </summary>
        ISO19139_Boolean
    }
}
