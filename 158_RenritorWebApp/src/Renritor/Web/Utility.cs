/*
 * Collects web helpers shared by pages. One tests whether an exception matches a target type,
 * judged by its message text or its type name. One merges form and query-string values into one
 * case-insensitive collection. The others store and read login details as four cookies.
 * SetLoginCookies and GetLoginCookies are a pair through SetCookie and GetCookieValue, which
 * URL-encode on write and decode on read, so values come back as they were written.
 */
namespace Renritor.Web
{
    using System;
    using System.Collections.Specialized;
    using System.Text.RegularExpressions;
    using System.Web;

    public static class Utility
    {
        private const string REQUEST_IN_POST = "POST";
        private const string LastUserName = "LastUserName";
        private const string SystemUserName = "SystemUser";
        private const string SystemUserPassword = "SystemUserPassword";
        private const string ServiceName = "ServiceName";

        /// <summary>
        /// Runs three checks in order. First the message is matched against "Type", one whitespace,
        /// one non-space character, then the full type name. For namespace A.B and name C the
        /// pattern is ^Type\s\SA\.B\.C.+, which matches a message starting "Type 'A.B.C' ...". For
        /// a target named MgException, any Mg...Exception in that namespace also counts. Last, the
        /// simple type names are compared, ignoring namespaces.
        /// </summary>
        public static bool JudgeExceptionType(Exception ex, Type targetType)
        {
            // Dots are escaped so they match only a literal dot in the message.
            string nameSpaceString = targetType.Namespace.Replace(".", @"\.");
            string match = string.Format(@"^Type\s\S{0}\.{1}.+", nameSpaceString, targetType.Name);
            Regex re = new Regex(match, RegexOptions.IgnoreCase);
            if (re.IsMatch(ex.Message))
            {
                return true;
            }

            if (targetType.Name == "MgException")
            {
                match = string.Format(@"^Type\s\S{0}\.Mg\w+Exception.+", nameSpaceString);
                re = new Regex(match, RegexOptions.IgnoreCase);
                if (re.IsMatch(ex.Message))
                {
                    return true;
                }
            }

            Type exType = ex.GetType();
            if (exType.Name != targetType.Name)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Get all parameters of the request from both the query string and the post data.
        /// 从请求中获取参数列表，不区分大小写。
        /// </summary>
        /// <param name="request">The request.</param>
        /// <returns>the parameter collection.</returns>
        public static NameValueCollection GetParameterFromRequest(HttpRequest request)
        {
            // Case-insensitive keys mean "Action" and "ACTION" land in one entry.
            NameValueCollection returnValueCollection =
                new NameValueCollection(StringComparer.InvariantCultureIgnoreCase);

            // check if request is POST, include post data
            bool fromPost = request.RequestType.Equals(REQUEST_IN_POST, StringComparison.InvariantCultureIgnoreCase);
            if (fromPost)
            {
                foreach (string name in request.Form.Keys)
                {
                    returnValueCollection[name] = request.Form[name];
                }
            }

            // Query-string values are written after form values and the indexer replaces, so the
            // query string wins: form ACTION=a with query action=b yields "b".
            foreach (string name in request.QueryString.Keys)
            {
                returnValueCollection[name] = request.QueryString[name];
            }

            return returnValueCollection;
        }

        /// <summary>
        /// 保存登陆时的用户名称、密码以及登陆方式等信息
        /// </summary>
        /// <param name="response">应答给浏览器的消息</param>
        /// <param name="username">应用用户帐号</param>
        /// <param name="systemUsername">系统用户帐号</param>
        /// <param name="encryptedsystemPassword">加密的系统用户帐号密码</param>
        /// <param name="serviceName">服务名称</param>
        public static void SetLoginCookies(HttpResponse response, string username, string systemUsername, string encryptedsystemPassword, string serviceName)
        {
            SetCookie(response, LastUserName, username);
            SetCookie(response, SystemUserName, systemUsername);
            SetCookie(response, SystemUserPassword, encryptedsystemPassword);
            SetCookie(response, ServiceName, serviceName);
        }

        /// <summary>
        /// 保存cookie内容
        /// </summary>
        /// <param name="response">应答给浏览器的消息</param>
        /// <param name="name">cookie名称</param>
        /// <param name="value">cookie值</param>
        private static void SetCookie(HttpResponse response, string name, string value)
        {
            // An existing cookie of the same name in the response is updated rather than added a
            // second time.
            HttpCookie cookie = response.Cookies[name];
            if (cookie == null)
            {
                cookie = new HttpCookie(name);
                response.Cookies.Add(cookie);
            }

            cookie.Value = HttpUtility.UrlEncode(value);
            cookie.Path = "/";
            cookie.HttpOnly = true;
            // The cookie is marked Secure only when the current request came over HTTPS, so
            // plain-HTTP sites still get it back.
            cookie.Secure = HttpContext.Current != null && HttpContext.Current.Request.IsSecureConnection;
            // A far-future expiry keeps the cookie across browser restarts.
            cookie.Expires = new DateTime(3000, 1, 1);
        }

        /// <summary>
        /// 从请求消息中取出保存的登陆信息
        /// </summary>
        /// <param name="request">请求消息</param>
        /// <param name="userName">应用用户帐号</param>
        /// <param name="sysUserName">系统用户帐号</param>
        /// <param name="encryptedSystemUserPsw">加密的系统用户帐号密码</param>
        /// <param name="serviceName">服务名称</param>
        public static void GetLoginCookies(HttpRequest request, ref string userName, ref string sysUserName, ref string encryptedSystemUserPsw, ref string serviceName)
        {
            // With no cookie collection the ref arguments keep their incoming values. Otherwise
            // all four are overwritten, and any missing cookie yields an empty string.
            if (request.Cookies == null)
            {
                return;
            }

            userName = GetCookieValue(request, LastUserName);
            sysUserName = GetCookieValue(request, SystemUserName);
            encryptedSystemUserPsw = GetCookieValue(request, SystemUserPassword);
            serviceName = GetCookieValue(request, ServiceName);
        }

        /// <summary>
        /// 获取cookie的值
        /// </summary>
        /// <param name="request">请求消息</param>
        /// <param name="name">cookie的名称</param>
        /// <returns>cookie的值</returns>
        private static string GetCookieValue(HttpRequest request, string name)
        {
            HttpCookie cookie = request.Cookies[name];
            if (cookie == null)
            {
                return string.Empty;
            }

            // The null-coalescing keeps the result non-null.
            return HttpUtility.UrlDecode(cookie.Value) ?? string.Empty;
        }
    }
}
