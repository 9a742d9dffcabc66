namespace Renritor.Web.App.URLInvoking
{
    using System.Collections.Specialized;
    using Renritor.Forms;

    /// <summary>
    /// 描述IInvokingTask接口，定义所有的URL调用的接口
    /// </summary>
    public interface IInvokingTask
    {
        /// <summary>
        /// 获取调用方法的名称
        /// </summary>
        string Name { get; }

        /// <summary>
        /// Sets Application
        /// </summary>
        Application Application { set; }

        /// <summary>
        /// 验证调用URL传入的参数的合法性
        /// </summary>
        /// <param name="parameters">调用URL传入的参数</param>
        /// <returns>验证结果，如合法则返回空字符串</returns>
        string ValidateParameter(NameValueCollection parameters);

        /// <summary>
        /// 执行调用URL的请求
        /// </summary>
        /// <param name="parameters">调用URL传入的参数</param>
        /// <returns>是否都调用成功，如果成功失败都可以忽略false</returns>
        bool Execute(NameValueCollection parameters);
    }
}
