/*
 * Maps numeric license error codes to localized text from the shared AppResource instance; zero
 * means success, and any code without its own case gets a generic formatted message.
 */
using Microsoft.Win32;

namespace Renritor.License
{
    internal class ErrorMessageParser
    {
        /// <summary>
        /// 根据错误码返回错误提示信息
        /// </summary>
        /// <param name="errorCode">错误码</param>
        /// <returns>错误提示信息</returns>
        public static string Parser(int errorCode)
        {
            string errorMessage;
            AppResource myRes = AppResource.Instance();

            // Codes 1001 to 1005 and 1007 map to fixed messages; 1006 has no case, so it reaches
            // the default branch like any other code.
            switch (errorCode)
            {
                case 1001:
                    errorMessage = myRes.GetRegistryRootFailed;
                    break;

                case 1002:
                    errorMessage = myRes.GetInstLocationFailed;
                    break;

                case 1003:
                    errorMessage = myRes.GetResPathFailed;
                    break;

                case 1004:
                    errorMessage = myRes.LicObjectNull;
                    break;

                case 1005:
                    errorMessage = myRes.MgLicObjectNull;
                    break;

                case 1007:
                    errorMessage = myRes.UnsupportedFunctionality;
                    break;

                case 0:
                    errorMessage = myRes.LiceseSucceed;
                    break;

                default:
                    // For example, code 42 yields AdLMFailed_0 formatted with 42 as its only
                    // argument.
                    errorMessage = string.Format(myRes.AdLMFailed_0, errorCode);
                    break;
            }

            return errorMessage;
        }
    }   //class
}   //namespace
