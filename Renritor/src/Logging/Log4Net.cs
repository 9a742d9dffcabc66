using System;
using System.IO;
using log4net;
using log4net.Appender;
using log4net.Config;
using log4net.Layout;
using log4net.Repository.Hierarchy;

namespace Renritor.Logging
{
    /// <summary>
    /// Sets up log4net for a program of the product: the file "&lt;product&gt;.log4net.config"
    /// beside the program when there is one, else a rolling log file
    /// "&lt;product&gt;.log" under the user's local application data folder (Renritor).
    /// </summary>
    public static class Log4Net
    {
        public static void Configure(string productName)
        {
            string configFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, productName + ".log4net.config");
            if (File.Exists(configFile))
            {
                XmlConfigurator.ConfigureAndWatch(new FileInfo(configFile));
                return;
            }

            PatternLayout layout = new PatternLayout("%date [%thread] %-5level %logger - %message%newline");
            layout.ActivateOptions();
            RollingFileAppender appender = new RollingFileAppender
            {
                File = Path.Combine(LogFolder, productName + ".log"),
                AppendToFile = true,
                RollingStyle = RollingFileAppender.RollingMode.Size,
                MaxSizeRollBackups = 3,
                MaximumFileSize = "1MB",
                Layout = layout
            };
            appender.ActivateOptions();
            BasicConfigurator.Configure(LogManager.GetRepository(typeof(Log4Net).Assembly), appender);
            LogManager.GetLogger(typeof(Log4Net)).Info(productName + " started");
        }

        /// <summary>The folder the product's own log files go to.</summary>
        public static string LogFolder
        {
            get
            {
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Renritor");
            }
        }
    }
}
