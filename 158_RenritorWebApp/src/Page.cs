using System;
using Renritor.Forms.Logic;
using Renritor.Web.App.Positionfinder;

/// <summary>
///  Base class for ASP.NET pages
/// </summary>
/// <remarks>
///  This class provides a way to map any Form logic with an ASP.NET page. 
///  Simply derive your Web page from this class and call <see cref="GetLogic" /> 
///  to instanciate a new logic for a specific <see cref="Form" />.
/// </remarks>
namespace Renritor.Web.App
{
    public class Page : System.Web.UI.Page
    {
        /// <summary>
        /// Instanciates a new logic object
        /// </summary>
        /// <param name="type"> The logic type to instanciate. Could be any <see cref="ApplicationLogic" />, typically:<br/>
        ///     <see cref="WebPageLogic" /> and <see cref="WebPageSearchLogic" /> for map browser pages<br/>
        /// </param>
        /// <returns> A new <see cref="ApplicationLogic" /> object that
        ///           could be used to process a business case. </returns>
        protected ApplicationLogic GetLogic(Type type)
        {
            // The logic is created once per page instance and cached, so the type passed on later
            // calls is ignored and the first logic is returned.
            if (this._Logic == null)
            {
                Client client = (Client)Session["TBWeb"];

                // Allow client to don't take care of thread sync
                client.Begin(this);

                // string.Concat turns a missing ViewState entry into "", so a first request gets a
                // new id kept in ViewState and postbacks reuse it.
                string FormId = string.Concat(this.ViewState["FormId"]);
                if (FormId == "")
                {
                    FormId = Guid.NewGuid().ToString();
                    this.ViewState["FormId"] = FormId;
                }
                // The id ties the logic to this form across postbacks of the same page.
                try
                {
                    this._Logic = client.GetLogic(type, FormId);
                }
                finally
                {
                    // End of thread synchro
                    client.Finish(this);
                }
            }
            return this._Logic;
        }

        private ApplicationLogic _Logic = null;
    }

}
