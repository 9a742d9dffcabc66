using System;
using System.Windows.Forms;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    /// <summary>
    /// Indicates warning
    /// </summary>
    public class WarningException : Exception
    {
        /// <summary>
        /// Thrown for conditions the user should be warned about rather than treated as failures;
        /// carries only a message.
        /// </summary>
        public WarningException(string message)
            : base(message)
        {
        }
    }

#if ERROREXCEPTION_SECOND_COPY // built from ErrorException.cs (README)
    /// <summary>
    /// Indicates error
    /// </summary>
    public class ErrorException : Exception
    {
        /// <summary>
        /// Thrown to report an error; the import visitor wraps FDO exceptions in this type.
        /// </summary>
        public ErrorException(string message)
            : base(message)
        {
        }
    }
#endif

}
