//------------------------------------------------------------------------------
// Designer part of _Default: the controls its code-behind uses, declared in its markup
// (PositionFinderDataResult.aspx).
//------------------------------------------------------------------------------

public partial class _Default {

    protected global::System.Web.UI.WebControls.Label LabelCount;

    protected global::System.Web.UI.WebControls.GridView GridViewResults;
}
