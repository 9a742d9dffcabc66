namespace Renritor.Web.App
{
	// The disposing half of the wrapper: the wrapped map server object is disposed once, with it.
	internal partial class MgDisposableWrapper<T>
	{
		public void Dispose()
		{
			if (this.disposed)
			{
				return;
			}

			this.disposed = true;
			if (this.MgObject != null)
			{
				this.MgObject.Dispose();
			}
		}
	}
}
