/*
 * Makes the document with the given GUID the application's active document and reports the outcome
 * as a string rather than throwing: "success" on success, or an error message otherwise.
 */
using System;
using Renritor.Forms;
using Renritor.Forms.Web;

namespace Renritor.Web.App
{
    using Exception = System.Exception; // System's, not the namespace Renritor.Exception
    public class DocumentActivater : PageLogic
    {
        public DocumentActivater(Application application) : base(application)
        { }

        public string ActivateDocument(string documentGUID)
        {
            // A document that is already active is not reassigned; the collection is only
            // refreshed.
            if (documentGUID == Application.Documents.Active.Guid)
            {
                Application.Documents.Refresh();
                return "success";
            }

            foreach (Document doc in Application.Documents)
            {
                if (documentGUID == doc.Guid)
                {
                    try
                    {
                        Application.Documents.Active = doc;
                        return "success";
                    }
                    catch (Exception ex)
                    {
                        // A failure while switching is passed back as its message text.
                        return ex.Message;
                    }
                }
            }

            return string.Format(Properties.Resources.Exception_NoProperDocument, documentGUID);
        }
    }
}
