using System;
using OSGeo.MapGuide;

namespace Renritor.Web.App
{
	// Wraps MapGuide objects so that they can be used in using statements and
	// are explicitly disposed when done.

	internal partial class MgDisposableWrapper<T> : IDisposable
		where T : MgDisposable
	{
		/// <summary>
		/// The wrapper takes ownership; the wrapped object is disposed together with it.
		/// </summary>
		public MgDisposableWrapper(T mgObject)
		{
			this.MgObject = mgObject;
		}

		public T MgObject { get; private set; }

		private bool disposed;
	}
}
