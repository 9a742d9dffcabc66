using System;
using System.Collections.Generic;

namespace Renritor.Plot.Api
{
    /// <summary>Holds a handle for a scope and disposes it at the scope's end.</summary>
    internal sealed class ScopedGcRoot : IDisposable
    {
        private IDisposable handle;

        public ScopedGcRoot(IDisposable handle)
        {
            this.handle = handle;
        }

        public void Dispose()
        {
            if (null != handle)
                handle.Dispose();
            handle = null;
        }
    }

    internal static class SetExtensions
    {
        /// <summary>Adds the item; false where it is there already (the product's sets' Put).</summary>
        internal static bool Put<T>(this HashSet<T> set, T item)
        {
            return set.Add(item);
        }
    }
}
