using System;
using System.Runtime.Serialization;

namespace Renritor.WaterAnalysis
{
    /// <summary>
    /// 设置渲染专题的异常类.
    /// </summary>
    [Serializable]
    public class SettingThemeException : WaterAnalysisException
    {
        /// <summary>
        /// 专题名称.
        /// </summary>
        public string SettingTheme { get; private set; }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="info">SerializationInfo.</param>
        /// <param name="context">StreamingContext.</param>
        protected SettingThemeException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="message">异常消息.</param>
        /// <param name="theme">专题名称.</param>
        public SettingThemeException(string message, string theme)
            : base(message)
        {
            // This is the only place the theme name is assigned. The one-argument constructor
            // passes an empty string here, so an empty name means no theme was given. A null
            // argument is stored as null.
            SettingTheme = theme;
        }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="message">异常消息.</param>
        public SettingThemeException(string message) : this(message, string.Empty)
        {
        }
    }
}
