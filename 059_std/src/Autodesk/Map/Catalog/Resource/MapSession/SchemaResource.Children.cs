using System;

namespace Autodesk.Map.Catalog.Resource.MapSession
{
    public partial class SchemaResource
    {
        /// <summary>A schema is offered for expanding until its classes are read, then when it has some.</summary>
        public override bool HasChildren { get { return !IsInitialized || base.HasChildren; } }

        /// <summary>The schema's handles belong to its feature connection, which closes them: they are only let go here.</summary>
        private void DisposeManaged()
        {
            _schema = IntPtr.Zero;
            _connection = IntPtr.Zero;
        }
    }
}
