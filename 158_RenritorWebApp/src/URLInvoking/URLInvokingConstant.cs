/*
 * Holds the parameter and session key names used by URL invocation; each value is the literal key
 * callers must use.
 */
namespace Renritor.Web.App.URLInvoking
{
    /// <summary>
    /// URLInvokingConstant
    /// 定义URL调用中使用到的关键字
    /// </summary>
    public class URLInvokingConstant
    {
        public static readonly string TBSYS_USER = "MAPSYS_USER";

        public static readonly string TBSYS_PWD = "MAPSYS_PWD";

        public static readonly string ORCL_SERVICE = "SERVICE";

        public static readonly string TB_USER = "USER";

        public static readonly string TB_PWD = "PWD";

        public static readonly string WORKSPACE = "PROJECT";

        /// <summary>
        /// URLInvokingService upper-cases this parameter's value before looking up tasks, so task
        /// names match regardless of case.
        /// </summary>
        public static readonly string ACTION = "ACTION";

        public static readonly string SAME_PAGE = "SAMEPAGE";

        public static readonly string SESSION_SERVICE = "UrlInvokingService";

        public static readonly string SESSION_SERVICE_PARAMETERS = "UrlInvokingServiceParameters";

        public static readonly string SESSION_URLINVOKING_BLOCK_LOGOUT = "BlockLogout";
    }
}
