/*
 * Builds the connections used to sign in to the Renritor system database. Request values supply an
 * Oracle connection identifier and the user's name and password. GetSysConnection opens the system
 * connection, selects that user on it and returns the open connection to the caller.
 */
using System;
using System.Security;
using System.Web;
using Renritor.Data.Provider;
using Renritor.Data.Sys;
using Renritor.TbpReader;

namespace Renritor.Web.App
{
    public class LoginUtil
    {
        public static ConnectionIdentifier GetConnectionIdentifier(HttpRequest request)
        {
            var systemUserName = request["SystemUser"];
            var systemUserPassword = request["SystemUserPassword"];
            var serviceName = request["ServiceName"];
            // The Oracle plug-in is loaded first so the Oracle identifier type below can be
            // created.
            PlugInSupport.EnsurePlugInsLoaded(Renritor.TbpReader.PlugInType.Oracle);
            var oracleConnection = ConnectionIdentifier.Create<ConnectionIdentifier.Oracle>();
            oracleConnection.UserName = systemUserName;
            oracleConnection.Password = systemUserPassword;
            oracleConnection.ServiceName = serviceName;
            return oracleConnection;
        }

        public static SysConnection GetSysConnection(ConnectionIdentifier connectionIdentifier, string username, string password, System.Security.Principal.IPrincipal user)
        {
            var sysConnection = new SysConnection(connectionIdentifier);
            sysConnection.Open();
            try
            {
                // The special user name WINDOWS_USERNAME, compared after trimming and ignoring
                // case, selects the signed-in Windows account instead of a name and password; an
                // empty identity name is rejected.
                if ("WINDOWS_USERNAME".Equals(username.Trim(), StringComparison.InvariantCultureIgnoreCase))
                {
                    if (string.IsNullOrEmpty(user.Identity.Name))
                    {
                        throw new ArgumentException(Properties.Resources.Exception_IntegrateWindowsAuthentication);
                    }
                    sysConnection.SetSelectedUserToOSUser(user);
                }
                else
                {
                    sysConnection.SetSelectedUser(username, password);
                }
            }
            catch
            {
                // A sign-in that fails closes the connection opened for it.
                sysConnection.Dispose();
                throw;
            }
            // On success the caller owns the open connection and must dispose it.
            return sysConnection;
        }

        public static SysConnection GetSysConnection(HttpContext context)
        {
            var username = context.Request["Username"];
            var password = context.Request["Password"];
            return GetSysConnection(GetConnectionIdentifier(context.Request), username, password, context.User);
        }
    }
}
