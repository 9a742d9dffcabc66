using System;
using System.Runtime.Serialization;
using Renritor.Exception;

namespace Renritor.WaterAnalysis
{
    /// <summary>
    /// 水分析异常类.
    /// 所有自定义水分析异常类都继承自该类.
    /// </summary>
    [Serializable]
    public abstract class WaterAnalysisException : RenritorException
    {
        /// <summary>
        /// 异常响应处理方式.
        /// </summary>
        protected override Response? FixedResponse
        {
            // Every water analysis error, including both subclasses here, inherits this response,
            // so raising any of them tells the host to exit the program rather than continue. A
            // subclass needs its own override to respond differently.
            get { return Response.ExitProgram; }
        }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="message">异常消息.</param>
        protected WaterAnalysisException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="info">SerializationInfo.</param>
        /// <param name="context">StreamingContext.</param>
        protected WaterAnalysisException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// 构造函数.
        /// </summary>
        /// <param name="message">异常消息.</param>
        /// <param name="innerException">InnerException.</param>
        protected WaterAnalysisException(string message, System.Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
