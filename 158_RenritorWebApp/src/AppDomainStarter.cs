using System;
using System.IO;
using log4net;
using Renritor.Config;

namespace Renritor.Web.App
{
    /// <summary>
    /// Provides inter app domain call
    /// </summary>
    [Serializable]
    public class AppDomainStarter : MarshalByRefObject
    {
        /// <summary>
        /// Initialize: setup log4net and TBWeb product setting. 
        /// If the Product setting is failed, log will be written through log4net.
        /// </summary>
        public void Init()
        {
            // The flag is static, so log4net is set up once per app domain; each client domain has
            // its own copy and configures itself.
            if ( !mIsLog4netInited )
            {
                // The log config is looked up one folder above the bin folder.
                FileInfo configFile = new FileInfo ( System.IO.Path.Combine ( EnvironmentUtil.TBWebBinFolder , "..\\log4net.conf" ) );
                log4net.Config.XmlConfigurator.ConfigureAndWatch ( configFile );
                log4net.GlobalContext.Properties ["PRODUCT"] = Renritor.Config.ProductInfo.WebProductName;

                mIsLog4netInited = true;
            }

            ILog oLogger = LogManager.GetLogger ( this.GetType () );

            // Sets the product only when none is set, so a value already chosen in this domain is
            // kept.
            if ( ProductInfo.CurrentlyRunning == Product.None )
            {
                ProductInfo.SetCurrentlyRunningProduct ( Product.Web );

                oLogger.Info ( "Set product to be web" );
            }
            else
            {
                oLogger.Info ( "Product already set:" + ProductInfo.CurrentlyRunning );
            }
        }

        /// <summary>
        /// Static, not per instance, because each call through a new starter object would otherwise
        /// configure log4net again.
        /// </summary>
        private static bool mIsLog4netInited;
    }
}
