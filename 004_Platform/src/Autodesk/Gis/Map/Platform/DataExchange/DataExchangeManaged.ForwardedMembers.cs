/*
 * Gives the data-exchange wrapper classes their members by forwarding each one to a native
 * accessor in Module1, passing along the pointer that GetImpObj returns. ProgressArgs reports how
 * many features were read and inserted, and it accepts a status. The two kinds of feature event
 * expose their connection, their feature and their cancelled and handled flags. Flags that come
 * back from the native side as bytes become bool by comparison with zero. Two mapping collections
 * also get typed indexers built on GetItem and SetItem.
 */
using System;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    // The members the wrappers forward to their native objects.

    public partial class ProgressArgs
    {
        public unsafe int NumberRead
        {
            get { return Module1.IAcDxDataExchangeProgressArgs_GetNumberRead(GetImpObj()); }
        }

        public unsafe int NumberInserted
        {
            get { return Module1.IAcDxDataExchangeProgressArgs_GetNumberInserted(GetImpObj()); }
        }

        public unsafe ProgressStatus Status
        {
            // Status can only be written, and the enum goes to the native side as its int value.
            set { Module1.IAcDxDataExchangeProgressArgs_SetStatus(GetImpObj(), (int)value); }
        }
    }

    public partial class FeatureEventArgs
    {
        /// <summary>The feature connection the feature belongs to, wrapped by the feature data library.</summary>
        public unsafe OSGeo.FDO.Connections.IConnection Connection
        {
            // Each read builds a new wrapper around the returned pointer, so two reads give two
            // distinct wrapper objects.
            get { return new OSGeo.FDO.Connections.IConnectionImp(Module1.AcDxDataExchangeFeatureEventArgs_GetConnection(GetImpObj()), false); }
        }

        public unsafe Feature Feature
        {
            // The typed native pointer is turned into an IntPtr for ObjectFactory.CreateFeature on
            // every read, so no wrapper is cached.
            get { return ObjectFactory.CreateFeature(new IntPtr(Module1.AcDxDataExchangeFeatureEventArgs_GetFeature(GetImpObj())), false); }
        }
    }

    public partial class FeatureToBeEventArgs
    {
        public unsafe bool Cancelled
        {
            // Any non-zero byte from the native side reads as true.
            get { return Module1.AcDxDataExchangeFeatureToBeEventArgs_GetCancelled(GetImpObj()) != 0; }
        }

        public unsafe bool Handled
        {
            get { return Module1.AcDxDataExchangeFeatureToBeEventArgs_GetHandled(GetImpObj()) != 0; }
        }

        /// <summary>
        /// SetCancelled and SetHandled take no value, so through these members a flag can be raised
        /// but never cleared.
        /// </summary>
        public unsafe void SetCancelled()
        {
            Module1.AcDxDataExchangeFeatureToBeEventArgs_SetCancelled(GetImpObj());
        }

        public unsafe void SetHandled()
        {
            Module1.AcDxDataExchangeFeatureToBeEventArgs_SetHandled(GetImpObj());
        }
    }

    // The collections implement IList themselves (their explicit IList members); the items are
    // kept by the feature data library's collection base.
    public sealed partial class MappingAssociationCollection : System.Collections.IList { }
    public sealed partial class MappingAssociationMappingCollection : System.Collections.IList { }
    public sealed partial class MappingClassCollection : System.Collections.IList { }
    public sealed partial class MappingPropertyCollection : System.Collections.IList { }

    public sealed partial class MappingIdentityPropertyCollection : System.Collections.IList
    {
        public MappingIdentityProperty this[int index]
        {
            // The cast throws InvalidCastException if the stored item is of another type, and
            // range checks are left to GetItem and SetItem.
            get { return (MappingIdentityProperty)GetItem(index); }
            set { SetItem(index, value); }
        }
    }

    public sealed partial class MappingSchemaCollection : System.Collections.IList
    {
        public MappingSchema this[int index]
        {
            get { return (MappingSchema)GetItem(index); }
            set { SetItem(index, value); }
        }
    }
}
