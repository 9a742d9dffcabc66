using System;
using System.Runtime.Serialization;

namespace Renritor.WaterAnalysis
{
    /// <summary>
    /// 数据库连接标识异常类.
    /// </summary>
    [Serializable]
    public class ConnectionIdentiferException : WaterAnalysisException
    {
        /// <summary>
        /// 出错的数据库类型.
        /// </summary>
        public string DatabaseType { get; private set; }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="info">SerializationInfo.</param>
        /// <param name="context">StreamingContext.</param>
        protected ConnectionIdentiferException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="message">异常消息.</param>
        /// <param name="dbType">DatabaseType.</param>
        public ConnectionIdentiferException(string message, string dbType) : base(message)
        {
            // This is the only place the database type is assigned. The one-argument constructor
            // passes an empty string here, so an empty type means none was given. A null argument
            // is stored as null.
            DatabaseType = dbType;
        }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="message">异常消息.</param>
        public ConnectionIdentiferException(string message) : this(message, string.Empty)
        {
        }
    }
}
