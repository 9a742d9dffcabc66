namespace Renritor.Web.App.URLInvoking
{
    using System.Collections.Specialized;

    /// <summary>
    /// IInvokingURLService
    /// </summary>
    public interface IInvokingURLService
    {
        /// <summary>
        /// 添加一个URL调用任务
        /// </summary>
        /// <param name="task">要添加的任务</param>
        void AddTask(IInvokingTask task);

        /// <summary>
        /// 移除一个URL调用任务
        /// </summary>
        /// <param name="task">要移除的任务</param>
        void RemoveTask(IInvokingTask task);

        /// <summary>
        /// 获取指定的URL调用任务
        /// </summary>
        /// <param name="name">任务名称</param>
        /// <returns>相应的任务列表</returns>
        IInvokingTask[] GetTasks(string name);

        /// <summary>
        /// 验证URL调用请求的参数
        /// </summary>
        /// <param name="parameters">调用参数列表</param> 
        void ValidateParameters(NameValueCollection parameters);

        /// <summary>
        /// 执行URL调用任务列表
        /// </summary>
        /// <param name="parameters">调用参数列表</param>
        /// <param name="isValidate">是否验证参数</param>
        void PerformTasks(NameValueCollection parameters, bool isValidate);
    }
}
