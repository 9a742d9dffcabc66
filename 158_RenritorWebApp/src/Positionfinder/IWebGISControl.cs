namespace Renritor.Web.App.Positionfinder
{
    /// <summary>
    /// IWebGISControl用户控件(GIS控件)的接口
    /// </summary>
    public interface IWebGISControl
    {
        /// <summary>
        /// Sets Attributes
        /// </summary>
        string Attributes { set; }
    }
}
