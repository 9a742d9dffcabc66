/*
 * Collects the outcome of a schema import. It holds an error code that starts as eOk and that
 * callers may overwrite, and messages appended in arrival order. Messages returns the live list,
 * so changes made through it show up in the tracker.
 */
using System.Collections.Generic;

namespace Autodesk.GeoSpatialManager.GMSchemaEditor
{
    public class ImportSchemasTracking
    {
        private ImportSchemasErrorCode errorCode;
        private List<string> messages;

        public ImportSchemasTracking()
        {
            errorCode = ImportSchemasErrorCode.eOk;
            messages = new List<string>();
        }

        public ImportSchemasErrorCode ErrorCode
        {
            get
            {
                return errorCode;
            }
            set
            {
                errorCode = value;
            }
        }

        public List<string> Messages
        {
            get
            {
                return messages;
            }
        }

        public void ClearMessages()
        {
            messages.Clear();
        }

        public void AddMessage(string message)
        {
            messages.Add(message);
        }
    }
}
