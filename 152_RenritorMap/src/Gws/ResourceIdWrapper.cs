namespace Renritor.Map.Gws
{
    using OSGeo.MapGuide;
    using System;
    using System.Runtime.InteropServices;

    internal class ResourceIdWrapper : IEquatable<ResourceIdWrapper>, IDisposable
    {
        private MgResourceIdentifier _deleted;

        public ResourceIdWrapper(string resourceIdentifierString)
        {
            this._deleted = null;
            if (null == resourceIdentifierString)
            {
                throw new ArgumentNullException("resourceIdentifierString");
            }
            // Null is already rejected above, so only the empty string reaches this check;
            // whitespace is accepted.
            if (string.IsNullOrEmpty(resourceIdentifierString))
            {
                throw new ArgumentException("Parameter must not be an empty string", "resourceIdentifierString");
            }
            this._SetResourceIdentifier(new MgResourceIdentifier(resourceIdentifierString));
        }

        /// <summary>
        /// The wrapper takes over the given identifier, so disposing the wrapper disposes that
        /// identifier too.
        /// </summary>
        public ResourceIdWrapper(MgResourceIdentifier resourceIdentifier)
        {
            this._deleted = null;
            this._SetResourceIdentifier(resourceIdentifier);
        }

        public MgResourceIdentifier _Deleted
        {
            get
            {
                return this._deleted;
            }
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public override bool Equals(object otherObject)
        {
            ResourceIdWrapper wrapper = null;
            // Null or any other type becomes null here and compares unequal.
            wrapper = otherObject as ResourceIdWrapper;
            bool flag = this.Equals(wrapper);
            return flag;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public virtual bool Equals(ResourceIdWrapper otherResourceIdWrapper)
        {
            MgResourceIdentifier identifier;
            MgResourceIdentifier identifier2 = null;
            identifier = null;
            int num;
            bool flag;
            if (null == otherResourceIdWrapper)
            {
                flag = false;
            }
            else
            {
                identifier2 = this._deleted;
                identifier = otherResourceIdWrapper._deleted;
                // Both identifiers must be present, so a disposed wrapper equals nothing, not even
                // itself.
                if ((null != identifier2) && (null != identifier) && identifier2.Equals(identifier))
                {
                    num = 1;
                }
                else
                {
                    num = 0;
                }
                flag = num != 0;
            }
            return flag;
        }

        public override int GetHashCode()
        {
            int num;
            // A disposed wrapper hashes to -1, so its hash changes on disposal; remove it from
            // hashed collections before disposing it.
            if (null == this._deleted)
            {
                num = -1;
            }
            else
            {
                num = this._deleted.GetHashCode();
            }
            return num;
        }

        private void _DisposeInternal()
        {
            if (null == this._deleted)
            {
            }
            else
            {
                IDisposable disposable = this._deleted as IDisposable;
                int num;
                if (null != disposable)
                {
                    disposable.Dispose();
                    num = 0;
                }
                else
                {
                    num = 0;
                }
                // Clearing the field makes a repeated Dispose do nothing.
                this._deleted = null;
            }
        }

        private void _SetResourceIdentifier(MgResourceIdentifier resourceIdentifier)
        {
            if (null == resourceIdentifier)
            {
                throw new ArgumentNullException("resourceIdentifier");
            }
            this._deleted = resourceIdentifier;
        }

        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            // The identifier is released only through an explicit Dispose call, never when
            // disposing is false.
            if (disposing)
            {
                this._DisposeInternal();
            }
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
