/*
 * On load, registers a URLInvokingService with the application unless some IInvokingURLService is
 * already present. It then creates the built-in zoom and mark tasks with the application.
 */
namespace Renritor.Web.App.URLInvoking
{
    using System;
    using Renritor.Forms;
    using Renritor.Web.App.URLInvoking.Tasks;

    /// <summary>
    /// URLInvokingPlugin
    /// </summary>
    public class URLInvokingPlugin : ApplicationPlugIn
    {
        /// <summary>
        /// 服务启用时调用
        /// </summary>
        /// <param name="sender">事件发送者</param>
        /// <param name="e">事件参数</param>
        public override void OnLoad(object sender, EventArgs e)
        {
            if (this.Application.Services.GetService(typeof(IInvokingURLService)) == null)
            {
                this.Application.Services.RegisterService(new URLInvokingService(this.Application), false, false);
            }

            this.RegisterSystemTask();
        }

        private void RegisterSystemTask()
        {
            // The task objects are not kept here; they are created after the service check so that
            // an IInvokingURLService is registered while they are built.
            new ZoomViaFIDTask(this.Application);
            new ZoomViaBoundingBoxTask(this.Application);
            new MarkTask(this.Application);
        }
    }
}
