/*
 * Wraps a MapGuide resource identifier, so that two wrappers compare equal and hash alike when
 * their identifiers do, and disposes that identifier with the wrapper. Both constructors store the
 * identifier through _SetResourceIdentifier, which rejects null, so a new wrapper always holds
 * one. Dispose releases the identifier and clears the field; after that, the wrapper equals
 * nothing and hashes to -1.
 */
namespace Renritor.Map.Gws
{
    using OSGeo.MapGuide;
    using System;
    using System.Runtime.InteropServices;

    internal class ResourceIdWrapper : IEquatable<ResourceIdWrapper>, IDisposable
    {
        /// <summary>
        /// Null only after disposal, because both constructors throw rather than store null.
        /// </summary>
        private MgResourceIdentifier _resourceIdentifier;

        /// <summary>
        /// Null and empty strings are rejected before any MgResourceIdentifier is built.
        /// </summary>
        public ResourceIdWrapper(string resourceIdentifierString)
        {
            this._resourceIdentifier = null;
            if (null == resourceIdentifierString)
            {
                throw new ArgumentNullException("resourceIdentifierString");
            }
            if (string.IsNullOrEmpty(resourceIdentifierString))
            {
                throw new ArgumentException("Parameter must not be an empty string", "resourceIdentifierString");
            }
            this._SetResourceIdentifier(new MgResourceIdentifier(resourceIdentifierString));
        }

        /// <summary>
        /// The wrapper takes ownership: disposing it also disposes the identifier passed in here.
        /// </summary>
        public ResourceIdWrapper(MgResourceIdentifier resourceIdentifier)
        {
            this._resourceIdentifier = null;
            this._SetResourceIdentifier(resourceIdentifier);
        }

        public MgResourceIdentifier ResourceIdentifier
        {
            get
            {
                return this._resourceIdentifier;
            }
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public override bool Equals(object otherObject)
        {
            ResourceIdWrapper wrapper = null;
            // A null argument or one of another type becomes null, so the typed overload returns
            // false.
            wrapper = otherObject as ResourceIdWrapper;
            return this.Equals(wrapper);
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public virtual bool Equals(ResourceIdWrapper otherResourceIdWrapper)
        {
            MgResourceIdentifier otherIdentifier;
            MgResourceIdentifier ownIdentifier = null;
            otherIdentifier = null;
            int num;
            bool isEqual;
            if (null == otherResourceIdWrapper)
            {
                isEqual = false;
            }
            else
            {
                ownIdentifier = this._resourceIdentifier;
                otherIdentifier = otherResourceIdWrapper._resourceIdentifier;
                if ((null != ownIdentifier) && (null != otherIdentifier) && ownIdentifier.Equals(otherIdentifier))
                {
                    num = 1;
                }
                else
                {
                    num = 0;
                }
                isEqual = num != 0;
            }
            return isEqual;
        }

        public override int GetHashCode()
        {
            int hashCode;
            if (null == this._resourceIdentifier)
            {
                // Fixed value for a disposed wrapper, which equals nothing, so hash consistency
                // with Equals holds.
                hashCode = -1;
            }
            else
            {
                hashCode = this._resourceIdentifier.GetHashCode();
            }
            return hashCode;
        }

        private void _DisposeInternal()
        {
            if (null == this._resourceIdentifier)
            {
            }
            else
            {
                IDisposable disposable = this._resourceIdentifier as IDisposable;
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
                // Clearing the field makes later Dispose calls do nothing and switches Equals and
                // GetHashCode to their disposed results.
                this._resourceIdentifier = null;
            }
        }

        private void _SetResourceIdentifier(MgResourceIdentifier resourceIdentifier)
        {
            if (null == resourceIdentifier)
            {
                throw new ArgumentNullException("resourceIdentifier");
            }
            this._resourceIdentifier = resourceIdentifier;
        }

        /// <summary>
        /// Managed cleanup runs only when disposing is true; a call with false releases nothing.
        /// </summary>
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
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
