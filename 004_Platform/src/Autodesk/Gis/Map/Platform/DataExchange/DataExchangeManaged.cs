/*
 * Wraps native data exchange objects in managed classes that each hold a raw handle through a
 * Disposable-derived base, with an ownership flag passed in at construction. Each wrapper's
 * GetImpObj casts the stored UnmanagedObject to its native type, and GetDisposableObject returns
 * that same address to the base class. ObjectFactory turns a raw IntPtr plus an ownership flag
 * into the matching wrapper. DataExchangeService receives native callback pointers, wraps each one
 * through ObjectFactory without taking ownership, and raises the matching managed event for
 * progress and for insert, update and delete notices. The two collections route the untyped IList
 * members to their typed counterparts and add a typed CopyTo.
 */
using System;
using System.Collections.Generic;
using OSGeo.FDO.Common;
using OSGeo.FDO.Common.Xml;
using OSGeo.FDO.Runtime;

namespace Autodesk.Gis.Map.Platform.DataExchange
{
    /// <summary>
    /// Managed handle for a native feature; it adds no members beyond the pointer access that every
    /// wrapper here shares.
    /// </summary>
    public class Feature : Disposable
    {
        /// <summary>
        /// autoDelete is handed to the Disposable base as the ownership flag;
        /// ObjectFactory.CreateFeature passes its autoDispose argument straight through to it.
        /// </summary>
        internal Feature(IntPtr unmanaged, bool autoDelete)
            : base(unmanaged, autoDelete)
        { }

        /// <summary>
        /// Builds a wrapper around a zero handle that is not flagged for deletion, so GetImpObj on
        /// such an instance yields a null pointer.
        /// </summary>
        public Feature()
            : base(IntPtr.Zero, false)
        {
        }

        /// <summary>
        /// Reinterprets the stored handle as the native feature type with no check, so the handle
        /// must really have come from a native feature object.
        /// </summary>
        unsafe internal AcDxDataExchangeFeature* GetImpObj()
        {
            return (AcDxDataExchangeFeature*)((IntPtr)UnmanagedObject).ToPointer();
        }

        /// <summary>
        /// Converts the typed pointer back to an IntPtr, so the value equals UnmanagedObject; the
        /// base class receives the address through this override.
        /// </summary>
        public override unsafe IntPtr GetDisposableObject()
        {
            IntPtr lReturnPointer = new IntPtr(GetImpObj());
            return lReturnPointer;
        }
    }

    /// <summary>
    /// Holds static methods only, and the private constructor below blocks instances. Each method
    /// just calls the matching internal constructor with ptr and autoDispose, which lets callers
    /// outside this assembly build wrappers whose constructors are internal.
    /// </summary>
    public sealed class ObjectFactory
    {
        public static MappingProperty CreateMappingProperty(IntPtr ptr, bool autoDispose) { return new MappingProperty(ptr, autoDispose); }
        public static MappingClass CreateMappingClass(IntPtr ptr, bool autoDispose) { return new MappingClass(ptr, autoDispose); }
        public static MappingSchema CreateMappingSchema(IntPtr ptr, bool autoDispose) { return new MappingSchema(ptr, autoDispose); }
        public static MappingPropertyCollection CreateMappingPropertyCollection(IntPtr ptr, bool autoDispose) { return new MappingPropertyCollection(ptr, autoDispose); }
        public static MappingClassCollection CreateMappingClassCollection(IntPtr ptr, bool autoDispose) { return new MappingClassCollection(ptr, autoDispose); }
        public static MappingSchemaCollection CreateMappingSchemaCollection(IntPtr ptr, bool autoDispose) { return new MappingSchemaCollection(ptr, autoDispose); }
        /// <summary>
        /// Returns the ProgressArgs implementation behind its interface, so callers depend only on
        /// IProgressArgs.
        /// </summary>
        public static IProgressArgs CreateProgressArgs(IntPtr ptr, bool autoDispose) { return new ProgressArgs(ptr, autoDispose); }
        public static MappingAssociation CreateMappingAssociation(IntPtr ptr, bool autoDispose) { return new MappingAssociation(ptr, autoDispose); }
        public static MappingAssociationCollection CreateMappingAssociationCollection(IntPtr ptr, bool autoDispose) { return new MappingAssociationCollection(ptr, autoDispose); }
        public static MappingIdentityProperty CreateMappingIdentityProperty(IntPtr ptr, bool autoDispose) { return new MappingIdentityProperty(ptr, autoDispose); }
        public static MappingIdentityPropertyCollection CreateMappingIdentityPropertyCollection(IntPtr ptr, bool autoDispose) { return new MappingIdentityPropertyCollection(ptr, autoDispose); }
        public static MappingAssociationMapping CreateMappingAssociationMapping(IntPtr ptr, bool autoDispose) { return new MappingAssociationMapping(ptr, autoDispose); }
        public static MappingAssociationMappingCollection CreateMappingAssociationMappingCollection(IntPtr ptr, bool autoDispose) { return new MappingAssociationMappingCollection(ptr, autoDispose); }
        /// <summary>
        /// The wrapper only deletes the native feature when autoDispose is true; the callbacks
        /// below pass false for their argument objects.
        /// </summary>
        public static Feature CreateFeature(IntPtr ptr, bool autoDispose) { return new Feature(ptr, autoDispose); }

        /// <summary>
        /// The two event-argument factories return interfaces; the service's callbacks use them to
        /// wrap native argument pointers.
        /// </summary>
        public static IFeatureEventArgs CreateFeatureEventArgs(IntPtr ptr, bool autoDispose) { return new FeatureEventArgs(ptr, autoDispose); }
        public static IFeatureToBeEventArgs CreateFeatureToBeEventArgs(IntPtr ptr, bool autoDispose) { return new FeatureToBeEventArgs(ptr, autoDispose); }

        private ObjectFactory()
        {
        }
    }

    public partial class FeatureEventArgs : Disposable, IFeatureEventArgs
    {
        /// <summary>
        /// Same ownership convention as Feature: autoDelete tells the base whether this wrapper
        /// owns the native arguments object.
        /// </summary>
        internal FeatureEventArgs(IntPtr unmanaged, bool autoDelete)
            : base(unmanaged, autoDelete)
        { }
        /// <summary>
        /// Zero-handle instance that is not flagged for deletion, matching Feature's public
        /// constructor.
        /// </summary>
        public FeatureEventArgs()
            : base(IntPtr.Zero, false)
        { }

        unsafe internal AcDxDataExchangeFeatureEventArgs* GetImpObj()
        {
            return (AcDxDataExchangeFeatureEventArgs*)((IntPtr)UnmanagedObject).ToPointer();
        }

        public override unsafe IntPtr GetDisposableObject()
        {
            IntPtr lRetPtr = new IntPtr(GetImpObj());
            return lRetPtr;
        }
    };

    /// <summary>
    /// Bridges native callbacks to managed events. Each CallBack method wraps its pointer argument
    /// and raises exactly one event, so subscribing to an event is how managed code observes the
    /// matching native notice.
    /// </summary>
    public class DataExchangeService : Disposable, IManagedBridge
    {
        #region Event Handlers

        public delegate void ProgressEventHandler(IProgressArgs value0);
        public virtual event ProgressEventHandler ProgressEvent;
        /// <summary>
        /// Every raise method follows this pattern: with no subscribers the delegate is null and
        /// the call does nothing; otherwise all handlers run synchronously on the thread that made
        /// the callback. Being virtual, a subclass can intercept an event before it reaches
        /// subscribers.
        /// </summary>
        protected virtual void raise_ProgressEvent(IProgressArgs value0)
        {
            if (ProgressEvent != null) ProgressEvent(value0);
        }

        public delegate void FeatureToBeInsertedEventHandler(IFeatureToBeEventArgs value0);
        public virtual event FeatureToBeInsertedEventHandler FeatureToBeInsertedEvent;
        /// <summary>
        /// The three "to be" events take IFeatureToBeEventArgs, while the done and cancelled events
        /// take IFeatureEventArgs, so a handler's signature depends on which stage it listens to.
        /// </summary>
        protected virtual void raise_FeatureToBeInsertedEvent(IFeatureToBeEventArgs value0)
        {
            if (FeatureToBeInsertedEvent != null) FeatureToBeInsertedEvent(value0);
        }

        public delegate void FeatureInsertedEventHandler(IFeatureEventArgs value0);
        public virtual event FeatureInsertedEventHandler FeatureInsertedEvent;
        protected virtual void raise_FeatureInsertedEvent(IFeatureEventArgs value0)
        {
            if (FeatureInsertedEvent != null) FeatureInsertedEvent(value0);
        }

        /// <summary>
        /// Cancelled notices share the argument type of the completed notice, so one handler body
        /// can serve both if given matching delegates.
        /// </summary>
        public delegate void FeatureInsertCancelledEventHandler(IFeatureEventArgs value0);
        public virtual event FeatureInsertCancelledEventHandler FeatureInsertCancelledEvent;
        protected virtual void raise_FeatureInsertCancelledEvent(IFeatureEventArgs value0)
        {
            if (FeatureInsertCancelledEvent != null) FeatureInsertCancelledEvent(value0);
        }

        public delegate void FeatureToBeUpdatedEventHandler(IFeatureToBeEventArgs value0);
        public virtual event FeatureToBeUpdatedEventHandler FeatureToBeUpdatedEvent;
        protected virtual void raise_FeatureToBeUpdatedEvent(IFeatureToBeEventArgs value0)
        {
            if (FeatureToBeUpdatedEvent != null) FeatureToBeUpdatedEvent(value0);
        }

        public delegate void FeatureUpdatedEventHandler(IFeatureEventArgs value0);
        public virtual event FeatureUpdatedEventHandler FeatureUpdatedEvent;
        protected virtual void raise_FeatureUpdatedEvent(IFeatureEventArgs value0)
        {
            if (FeatureUpdatedEvent != null) FeatureUpdatedEvent(value0);
        }

        public delegate void FeatureUpdateCancelledEventHandler(IFeatureEventArgs value0);
        public virtual event FeatureUpdateCancelledEventHandler FeatureUpdateCancelledEvent;
        protected virtual void raise_FeatureUpdateCancelledEvent(IFeatureEventArgs value0)
        {
            if (FeatureUpdateCancelledEvent != null) FeatureUpdateCancelledEvent(value0);
        }
        
        public delegate void FeatureToBeDeletedEventHandler(IFeatureToBeEventArgs value0);
        public virtual event FeatureToBeDeletedEventHandler FeatureToBeDeletedEvent;
        protected virtual void raise_FeatureToBeDeletedEvent(IFeatureToBeEventArgs value0)
        {
            if (FeatureToBeDeletedEvent != null) FeatureToBeDeletedEvent(value0);
        }

        public delegate void FeatureDeletedEventHandler(IFeatureEventArgs value0);
        public virtual event FeatureDeletedEventHandler FeatureDeletedEvent;
        protected virtual void raise_FeatureDeletedEvent(IFeatureEventArgs value0)
        {
            if (FeatureDeletedEvent != null) FeatureDeletedEvent(value0);
        }

        public delegate void FeatureDeleteCancelledEventHandler(IFeatureEventArgs value0);
        public virtual event FeatureDeleteCancelledEventHandler FeatureDeleteCancelledEvent;
        protected virtual void raise_FeatureDeleteCancelledEvent(IFeatureEventArgs value0)
        {
            if (FeatureDeleteCancelledEvent != null) FeatureDeleteCancelledEvent(value0);
        }

        #endregion

        /// <summary>
        /// There is no public constructor, so instances are created only inside this assembly from
        /// an existing native service pointer.
        /// </summary>
        internal DataExchangeService(IntPtr unmanaged, bool autoDelete)
            : base(unmanaged, autoDelete)
        { }

        unsafe internal AcDxDataExchangeService* GetImpObj()
        {
            return (AcDxDataExchangeService*)((IntPtr)UnmanagedObject).ToPointer();
        }

        public override unsafe IntPtr GetDisposableObject()
        {
            IntPtr lReturnPointer = new IntPtr(GetImpObj());
            return lReturnPointer;
        }

        /// <summary>
        /// The args wrapper is created with autoDispose false, so it is not flagged to delete the
        /// native progress object, which stays owned by whoever invoked the callback. A null val
        /// becomes IntPtr.Zero and is still wrapped and raised.
        /// </summary>
        public virtual unsafe void ProgressCallBack(IAcDxDataExchangeProgressArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IProgressArgs args = ObjectFactory.CreateProgressArgs(ptr, false);
            raise_ProgressEvent(args);
        }
#pragma warning disable 1591
        /// <summary>
        /// Uses the same wrap-then-raise steps as ProgressCallBack, but with the "to be" argument
        /// type; each insert, update and delete stage below repeats this pattern with its own
        /// event.
        /// </summary>
        public virtual unsafe void FeatureToBeInsertedCallBack(AcDxDataExchangeFeatureToBeEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureToBeEventArgs args = ObjectFactory.CreateFeatureToBeEventArgs(ptr, false);
            raise_FeatureToBeInsertedEvent(args);
        }

        /// <summary>
        /// Wraps with autoDispose false like the other callbacks, so disposing the args inside a
        /// handler is not expected to free the native object.
        /// </summary>
        public virtual unsafe void FeatureInsertedCallBack(AcDxDataExchangeFeatureEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureEventArgs args = ObjectFactory.CreateFeatureEventArgs(ptr, false);
            raise_FeatureInsertedEvent(args);
        }

        /// <summary>
        /// The cancelled notice reuses the feature-event wrapper rather than a separate type.
        /// </summary>
        public virtual unsafe void FeatureInsertCancelledCallBack(AcDxDataExchangeFeatureEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureEventArgs args = ObjectFactory.CreateFeatureEventArgs(ptr, false);
            raise_FeatureInsertCancelledEvent(args);
        }

        /// <summary>
        /// Update stage, "to be" form: wraps and raises FeatureToBeUpdatedEvent.
        /// </summary>
        public virtual unsafe void FeatureToBeUpdatedCallBack(AcDxDataExchangeFeatureToBeEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureToBeEventArgs args = ObjectFactory.CreateFeatureToBeEventArgs(ptr, false);
            raise_FeatureToBeUpdatedEvent(args);
        }

        public virtual unsafe void FeatureUpdatedCallBack(AcDxDataExchangeFeatureEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureEventArgs args = ObjectFactory.CreateFeatureEventArgs(ptr, false);
            raise_FeatureUpdatedEvent(args);
        }

        public virtual unsafe void FeatureUpdateCancelledCallBack(AcDxDataExchangeFeatureEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureEventArgs args = ObjectFactory.CreateFeatureEventArgs(ptr, false);
            raise_FeatureUpdateCancelledEvent(args);
        }
        
        /// <summary>
        /// Delete stage, "to be" form: wraps and raises FeatureToBeDeletedEvent.
        /// </summary>
        public virtual unsafe void FeatureToBeDeletedCallBack(AcDxDataExchangeFeatureToBeEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureToBeEventArgs args = ObjectFactory.CreateFeatureToBeEventArgs(ptr, false);
            raise_FeatureToBeDeletedEvent(args);
        }

        public virtual unsafe void FeatureDeletedCallBack(AcDxDataExchangeFeatureEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureEventArgs args = ObjectFactory.CreateFeatureEventArgs(ptr, false);
            raise_FeatureDeletedEvent(args);
        }

        public virtual unsafe void FeatureDeleteCancelledCallBack(AcDxDataExchangeFeatureEventArgs* val)
        {
            IntPtr ptr = new IntPtr(val);
            IFeatureEventArgs args = ObjectFactory.CreateFeatureEventArgs(ptr, false);
            raise_FeatureDeleteCancelledEvent(args);
        }
#pragma warning restore 1591

    }

    /// <summary>
    /// Derives from the FDO XmlSaxHandler, so an instance can be passed wherever that handler type
    /// is accepted, while still exposing its own native type through GetImpObj.
    /// </summary>
    public class MappingAssociation: XmlSaxHandler
    {
        internal MappingAssociation(IntPtr unmanaged, bool autoDelete)
            : base(unmanaged, autoDelete)
        { }

        unsafe internal AcDxMappingAssociation* GetImpObj()
        {
            return (AcDxMappingAssociation*)((IntPtr)UnmanagedObject).ToPointer();
        }

        public override unsafe IntPtr GetDisposableObject()
        {
            IntPtr lReturnPointer = new IntPtr(GetImpObj());
            return lReturnPointer;
        }
    }

    /// <summary>
    /// Same wrapper shape as MappingAssociation, over the native association-mapping type.
    /// </summary>
    public class MappingAssociationMapping : XmlSaxHandler
    {
        internal MappingAssociationMapping(IntPtr unmanaged, bool autoDelete)
            : base(unmanaged, autoDelete)
        { }

        unsafe internal AcDxMappingAssociationMapping* GetImpObj()
        {
            return (AcDxMappingAssociationMapping*)((IntPtr)UnmanagedObject).ToPointer();
        }

        public override unsafe IntPtr GetDisposableObject()
        {
            IntPtr lReturnPointer = new IntPtr(GetImpObj());
            return lReturnPointer;
        }
    }

    public sealed partial class MappingIdentityPropertyCollection : CollectionBase
    {
        internal MappingIdentityPropertyCollection(IntPtr unmanaged, bool autoDelete)
            : base(unmanaged, autoDelete)
        { }

        unsafe internal AcDxMappingIdentityPropertyCollection* GetImpObj()
        {
            return (AcDxMappingIdentityPropertyCollection*)((IntPtr)UnmanagedObject).ToPointer();
        }

        /// <summary>
        /// Sealed, so the disposal address of this sealed collection cannot be redirected further.
        /// </summary>
        public sealed override unsafe IntPtr GetDisposableObject()
        {
            IntPtr lReturnPointer = new IntPtr(GetImpObj());
            return lReturnPointer;
        }

        #region IList interface implementation

        /// <summary>
        /// The setter converts with "as", so a value of another type reaches the typed indexer as
        /// null instead of causing an InvalidCastException here.
        /// </summary>
        object System.Collections.IList.this[int index]
        {
            get
            {
                return this[index];
            }
            set
            {
                this[index] = value as MappingIdentityProperty;
            }
        }

        /// <summary>
        /// Like every IList member below, this one applies the same "as" conversion and then calls
        /// the typed overload, so any wrong-typed argument arrives there as null.
        /// </summary>
        int System.Collections.IList.Add(object value)
        {
            return this.Add(value as MappingIdentityProperty);
        }

        bool System.Collections.IList.Contains(object value)
        {
            return Contains(value as MappingIdentityProperty);
        }

        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf(value as MappingIdentityProperty);
        }

        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, value as MappingIdentityProperty);
        }

        void System.Collections.IList.Remove(object value)
        {
            Remove(value as MappingIdentityProperty);
        }

        #endregion

        /// <summary>
        /// Copies the elements in order, starting at pArray[index]. The checks run in this order:
        /// null array, then negative index, then room in the array. For example, with Count 3 and
        /// an array of length 5, index 2 fits (3 + 2 = 5) and index 3 throws ArgumentException.
        /// Because index must also be less than the length, an index equal to the length throws
        /// even when the collection is empty.
        /// </summary>
        public void CopyTo(MappingIdentityProperty[] pArray, int index)
        {
            if (pArray == null)
                throw new System.ArgumentNullException();
            if (index < 0)
                throw new System.ArgumentOutOfRangeException();
            if ((pArray.Rank == 1) &&
                (index < pArray.Length) &&
                ((Count + index) <= pArray.Length))
            {
                for (int i = 0; i < Count; i++)
                {
                    // Reads through the typed indexer, so each element is fetched from the
                    // collection one at a time rather than copied in bulk.
                    pArray[i + index] = (MappingIdentityProperty)this[i];
                }
            }
            else
                throw new System.ArgumentException();
        }
    }

    public sealed partial class MappingSchemaCollection : CollectionBase
    {
        /// <summary>
        /// Same wrapper and IList adaptation as MappingIdentityPropertyCollection, but typed to
        /// MappingSchema.
        /// </summary>
        internal MappingSchemaCollection(IntPtr unmanaged, bool autoDelete)
            : base(unmanaged, autoDelete)
        {}

        unsafe internal AcDxMappingSchemaCollection* GetImpObj()
        {
            return (AcDxMappingSchemaCollection*)((IntPtr)UnmanagedObject).ToPointer();
        }

        public sealed override unsafe IntPtr GetDisposableObject()
        {
            IntPtr lReturnPointer = new IntPtr(GetImpObj());
            return lReturnPointer;
        }

        #region IList interface implementation

        /// <summary>
        /// The setter converts with "as", so a non-MappingSchema value arrives at the typed indexer
        /// as null.
        /// </summary>
        object System.Collections.IList.this[int index]
        {
            get
            {
                return this[index];
            }
            set
            {
                this[index] = value as MappingSchema;
            }
        }

        int System.Collections.IList.Add(object value)
        {
            return this.Add(value as MappingSchema);
        }

        bool System.Collections.IList.Contains(object value)
        {
            return Contains(value as MappingSchema);
        }

        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf(value as MappingSchema);
        }

        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, value as MappingSchema);
        }

        void System.Collections.IList.Remove(object value)
        {
            Remove(value as MappingSchema);
        }

        #endregion

        /// <summary>
        /// Uses the same checks and layout as the identity-property CopyTo. For example, with Count
        /// 2 and a length-2 array, only index 0 succeeds; index 1 gives 2 + 1 = 3, which is more
        /// than 2, and throws ArgumentException.
        /// </summary>
        public void CopyTo(MappingSchema[] pArray, int index)
        {
            if (pArray == null)
                throw new System.ArgumentNullException();
            if (index < 0)
                throw new System.ArgumentOutOfRangeException();
            if ((pArray.Rank == 1) &&
                (index < pArray.Length) &&
                ((Count + index) <= pArray.Length))
            {
                for (int i = 0; i < Count; i++)
                {
                    pArray[i + index] = (MappingSchema)this[i];
                }
            }
            else
                throw new System.ArgumentException();
        }
    }
}
