//------------------------------------------------------------------------------
// Designer part of WebCtrlPositionFinderStandard: the controls its code-behind uses, declared in its markup (WebCtrlPositionFinderStandard.ascx).
//------------------------------------------------------------------------------

public partial class WebCtrlPositionFinderStandard {

    protected global::System.Web.UI.WebControls.Label LblTitle1;

    protected global::System.Web.UI.WebControls.Panel Panel1;

    protected global::System.Web.UI.WebControls.Panel PanelInput1;

    protected global::System.Web.UI.WebControls.TextBox Input1;

    protected global::System.Web.UI.WebControls.Panel PanelInput1Go;

    protected global::System.Web.UI.WebControls.Button InputGo1;

    protected global::System.Web.UI.WebControls.Panel ACPanelInput1;

    protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox ACInput1;

    protected global::System.Web.UI.WebControls.Panel PanelList1;

    protected global::System.Web.UI.WebControls.DropDownList Dropdownlist1;

    protected global::System.Web.UI.WebControls.Label LblTitle2;

    protected global::System.Web.UI.WebControls.Panel Panel2;

    protected global::System.Web.UI.WebControls.Panel PanelInput2;

    protected global::System.Web.UI.WebControls.TextBox Input2;

    protected global::System.Web.UI.WebControls.Panel PanelInput2Go;

    protected global::System.Web.UI.WebControls.Button InputGo2;

    protected global::System.Web.UI.WebControls.Panel ACPanelInput2;

    protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox ACInput2;

    protected global::System.Web.UI.WebControls.Panel PanelList2;

    protected global::System.Web.UI.WebControls.DropDownList Dropdownlist2;

    protected global::System.Web.UI.WebControls.Label LblTitle3;

    protected global::System.Web.UI.WebControls.Panel Panel3;

    protected global::System.Web.UI.WebControls.Panel PanelInput3;

    protected global::System.Web.UI.WebControls.TextBox Input3;

    protected global::System.Web.UI.WebControls.Panel PanelInput3Go;

    protected global::System.Web.UI.WebControls.Button InputGo3;

    protected global::System.Web.UI.WebControls.Panel ACPanelInput3;

    protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox ACInput3;

    protected global::System.Web.UI.WebControls.Panel PanelList3;

    protected global::System.Web.UI.WebControls.DropDownList Dropdownlist3;

    protected global::System.Web.UI.WebControls.Label LblTitle4;

    protected global::System.Web.UI.WebControls.Panel Panel4;

    protected global::System.Web.UI.WebControls.Panel PanelInput4;

    protected global::System.Web.UI.WebControls.TextBox Input4;

    protected global::System.Web.UI.WebControls.Panel PanelInput4Go;

    protected global::System.Web.UI.WebControls.Button InputGo4;

    protected global::System.Web.UI.WebControls.Panel ACPanelInput4;

    protected global::Renritor.Web.App.Servercontrols.AutoCompleteTextBox ACInput4;

    protected global::System.Web.UI.WebControls.Panel PanelList4;

    protected global::System.Web.UI.WebControls.DropDownList Dropdownlist4;

    protected global::System.Web.UI.WebControls.ListBox ListBoxChoice;

    protected global::System.Web.UI.WebControls.Button butOk;

    protected global::System.Web.UI.WebControls.Button butClear;

    protected global::System.Web.UI.WebControls.PlaceHolder PlaceHolderMessage;
}
