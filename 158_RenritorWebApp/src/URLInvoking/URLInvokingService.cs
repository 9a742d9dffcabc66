/*
 * Keeps named IInvokingTask lists and dispatches a request to them by its ACTION parameter. Names
 * are upper-cased on every add, remove, lookup and dispatch, so matching ignores case, and several
 * tasks may share a name. ValidateParameters accepts a request when any task of that name accepts
 * it. PerformTasks runs the accepting tasks in insertion order until one reports success. Both
 * skip the LOGIN action and throw ArgumentException when no task accepts.
 */
namespace Renritor.Web.App.URLInvoking
{
    using System;
    using System.Collections.Generic;
    using System.Collections.Specialized;
    using System.Text;
    using Renritor.Data.Sys;
    using Renritor.Forms;
    using Renritor.Forms.Web;
    using Renritor.Services;
    using Renritor.Web.App.Properties;

    /// <summary>
    /// URLInvokingService
    /// url调用服务类
    /// </summary>
    internal class URLInvokingService : IService, IDisposable, IInvokingURLService
    {
        private const string ACTION_LOGIN = "LOGIN";
        private readonly Application application;
        /// <summary>
        /// Maps an upper-cased task name to its tasks in insertion order. Entries are never
        /// removed, so a name whose tasks were all removed keeps an empty list.
        /// </summary>
        private readonly Dictionary<string, List<IInvokingTask>> tasks = new Dictionary<string, List<IInvokingTask>>();

        /// <summary>
        /// Initializes a new instance of the URLInvokingService class.
        /// 构造函数
        /// </summary>
        /// <param name="application">应用程序对象</param>
        public URLInvokingService(Application application)
        {
            this.application = application;
        }

        public void AddTask(IInvokingTask task)
        {
            string taskName = task.Name.ToUpper();

            // The task receives the service's application when added and loses it again in
            // RemoveTask.
            task.Application = this.application;

            if (this.tasks.ContainsKey(taskName))
            {
                // Duplicates are allowed: adding the same task twice puts it in the list twice.
                this.tasks[taskName].Add(task);
            }
            else
            {
                List<IInvokingTask> list = new List<IInvokingTask>() { task };
                this.tasks[taskName] = list;
            }
        }

        public void RemoveTask(IInvokingTask task)
        {
            string taskName = task.Name.ToUpper();
            if (!this.tasks.ContainsKey(taskName))
            {
                return;
            }

            List<IInvokingTask> list = this.tasks[taskName];
            if (list.Contains(task))
            {
                // List.Remove drops only the first occurrence.
                list.Remove(task);
            }

            // Runs even when the task was not in the list, as long as its name is known.
            task.Application = null;
        }

        public IInvokingTask[] GetTasks(string name)
        {
            name = name.ToUpper();
            if (this.tasks.ContainsKey(name))
            {
                // ToArray hands out a copy, so callers cannot change the stored list.
                return this.tasks[name].ToArray();
            }

            return new IInvokingTask[] { };
        }

        /// <summary>
        /// 验证url调用请求的参数
        /// </summary>
        /// <param name="parameters">调用参数列表</param> 
        /// <exception cref="URLInvokingException">验证参数时发生错误</exception>
        /// <exception cref="ArgumentException">没有匹配的调用任务</exception>
        public void ValidateParameters(NameValueCollection parameters)
        {
            string action = parameters[URLInvokingConstant.ACTION].ToUpper();
            if (action.Equals(ACTION_LOGIN))
            {
                // unnecessary to validate for this URL invoking
                return;
            }

            List<string> errs = new List<string>();
            bool valid = this.tasks.ContainsKey(action);
            if (valid)
            {
                valid = false;

                // One accepting task is enough. With tasks returning "bad id" and "", the request
                // passes and "bad id" is discarded.
                foreach (IInvokingTask task in this.tasks[action])
                {
                    string err = task.ValidateParameter(parameters);
                    if (err.Equals(string.Empty))
                    {
                        valid = true;
                    }
                    else
                    {
                        errs.Add(err);
                    }
                }
            }

            if (!valid)
            {
                // With no errors collected, either no task of that name existed or its list was
                // empty, so the "no corresponding task" message is used. Otherwise all rejection
                // texts are joined with CRLF.
                throw new ArgumentException(errs.Count == 0
                                ? string.Format(Resources.Exception_NoCorresondingTask, action)
                                : string.Format(Resources.Exception_InvalidTaskParameter, action, ConnectString(errs, "\r\n")));
            }
        }

        /// <summary>
        /// 执行url调用任务列表
        /// </summary>
        /// <param name="parameters">调用参数列表</param>
        /// <param name="isValidate">是否验证参数</param>
        /// <exception cref="URLInvokingException">验证参数时发生错误或者执行任务时发生错误</exception>
        /// <exception cref="ArgumentException">没有匹配的调用任务</exception>
        public void PerformTasks(NameValueCollection parameters, bool isValidate)
        {
            string action = parameters[URLInvokingConstant.ACTION].ToUpper();

            if (action.Equals(ACTION_LOGIN))
            {
                return;
            }

            List<string> errs = new List<string>();
            bool valid = this.tasks.ContainsKey(action);
            if (valid)
            {
                valid = false;
                foreach (IInvokingTask task in this.tasks[action])
                {
                    string err = string.Empty;

                    // When isValidate is false every task counts as accepting.
                    if (isValidate)
                    {
                        err = task.ValidateParameter(parameters);
                    }

                    if (err.Equals(string.Empty))
                    {
                        valid = true;
                        // Execute returning true stops the loop; false lets the next accepting
                        // task run as well.
                        if (task.Execute(parameters))
                        {
                            break;
                        }
                    }
                    else
                    {
                        errs.Add(err);
                    }
                }
            }

            // Throws only when no task was accepted; accepted tasks that all return false from
            // Execute end without an exception.
            if (!valid)
            {
                throw new ArgumentException(errs.Count == 0 ? string.Format(Resources.Exception_NoCorresondingTask, action)
                                : string.Format(Resources.Exception_InvalidTaskParameter, action, ConnectString(errs, "\r\n")));
            }
        }

        /// <summary>
        /// Appends the separator after each item and then trims the last one: ["a","b"] gives
        /// "a\r\nb\r\n", then "a\r\nb". Callers pass only non-empty lists, which the trim relies
        /// on.
        /// </summary>
        private static string ConnectString(IEnumerable<string> strList, string connectStr)
        {
            StringBuilder sb = new StringBuilder();
            foreach (string err in strList)
            {
                sb.Append(err).Append(connectStr);
            }

            string result = sb.ToString();
            return result.Remove(result.Length - connectStr.Length);
        }

        public bool IsCompatible(IService service)
        {
            return true;
        }

        public void RegisterRequiredServices()
        {
        }

        public void Dispose()
        {
        }
    }
}
