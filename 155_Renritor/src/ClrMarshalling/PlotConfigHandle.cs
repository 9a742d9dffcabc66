/*
 * Wraps a PlotConfig so that disposing the handle disposes it. GetConfig and op_MemberSelection
 * both return the same wrapped object, and the handle keeps ownership of it.
 */
using System;
using Autodesk.AutoCAD.PlottingServices;

namespace ClrMarshalling
{
    internal class PlotConfigHandle : IDisposable
    {
        private PlotConfig config;

        public PlotConfigHandle(PlotConfig _ptr)
        {
            config = _ptr;
        }

        public PlotConfig GetConfig()
        {
            return config;
        }

        public PlotConfig op_MemberSelection()
        {
            return config;
        }

        private void ReleaseTarget()
        {
            // A handle built around null makes disposal a no-op.
            if (HasTarget())
            {
                IDisposable disposable = config;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        private bool HasTarget()
        {
            return config != null;
        }

        /// <summary>
        /// With disposing false nothing is released, so only an explicit Dispose call reaches the
        /// wrapped PlotConfig.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                ReleaseTarget();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
