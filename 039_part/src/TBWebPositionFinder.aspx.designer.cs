//------------------------------------------------------------------------------
// Designer part of TBWebPositionFinder: the controls its code-behind uses, declared in its markup (TBWebPositionFinder.aspx).
//------------------------------------------------------------------------------

public partial class TBWebPositionFinder {

    protected global::System.Web.UI.WebControls.PlaceHolder phWebCtrlContent;
}
