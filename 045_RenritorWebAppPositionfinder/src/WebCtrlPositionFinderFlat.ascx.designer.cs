//------------------------------------------------------------------------------
// Designer part of WebCtrlPositionFinderFlat: the controls its code-behind uses, declared in its markup
// (WebCtrlPositionFinderFlat.ascx).
//------------------------------------------------------------------------------

namespace Renritor.Web.App.Positionfinder
{
    public partial class WebCtrlPositionFinderFlat
    {
        protected global::System.Web.UI.WebControls.Panel Panel1;

        protected global::System.Web.UI.WebControls.Label LblTitle1;

        protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox Input1;

        protected global::System.Web.UI.WebControls.Panel Panel2;

        protected global::System.Web.UI.WebControls.Label LblTitle2;

        protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox Input2;

        protected global::System.Web.UI.WebControls.Panel Panel3;

        protected global::System.Web.UI.WebControls.Label LblTitle3;

        protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox Input3;

        protected global::System.Web.UI.WebControls.Panel Panel4;

        protected global::System.Web.UI.WebControls.Label LblTitle4;

        protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox Input4;

        protected global::System.Web.UI.WebControls.Panel Panel5;

        protected global::System.Web.UI.WebControls.Label LblTitle5;

        protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox Input5;

        protected global::System.Web.UI.WebControls.Button butFind;

        protected global::System.Web.UI.WebControls.Button butClear;

        protected global::System.Web.UI.WebControls.Label lblMessage;

        protected global::System.Web.UI.WebControls.PlaceHolder PlaceHolderMessage;
    }
}
