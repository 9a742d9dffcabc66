/*
 * Wraps a native feature service object behind the managed MgFeatureService API. Each data-access
 * method passes this wrapper's native pointer, plus the native pointers of its argument wrappers,
 * to a MapApiPINVOKE entry point and converts the result back. Object results are rebuilt through
 * MapApiPINVOKE.createObject from the class id, namespace and class name read off the returned
 * pointer, and a zero pointer comes back as null; string results are copied out of a UTF-16 buffer
 * that is then freed. The constructor registers an owning wrapper and Dispose unregisters and
 * deletes it, tying the native object's lifetime to this wrapper's. The class also exposes
 * feature, long-transaction and feature-source events, each raised through a public On method.
 */
namespace Autodesk.Gis.Map.Platform {
using System;
using System.Runtime.InteropServices;

/// <summary>
/// Derives from MgFeatureService but keeps its own pointer to the native object. Every override
/// routes through AcMapFeatureService_* entry points rather than the base class's, so calls reach
/// the native type this wrapper was built for.
/// </summary>
public class AcMapFeatureService : global::OSGeo.MapGuide.MgFeatureService {
  /// <summary>
  /// Native address of the wrapped object, passed as the first argument of every native call below.
  /// It is IntPtr.Zero for the protected parameterless construction and after Dispose; the native
  /// calls receive that zero unchanged.
  /// </summary>
  private global::System.IntPtr swigCPtr;

  /// <summary>
  /// Hides the base getCPtr so callers holding this type get this class's pointer. A null wrapper
  /// maps to IntPtr.Zero instead of throwing, so callers can pass an optional wrapper straight to
  /// native code.
  /// </summary>
  public new static global::System.IntPtr getCPtr(AcMapFeatureService obj) {
    return (obj == null) ? global::System.IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// The base class receives the same address converted by AcMapFeatureServiceToMgFeatureService,
  /// while this class keeps the unconverted one. Both wrappers share the cMemoryOwn flag, which
  /// Dispose later reads as swigCMemOwn.
  /// </summary>
  public AcMapFeatureService(global::System.IntPtr cPtr, bool cMemoryOwn) : base(global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureServiceToMgFeatureService(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
    // A zero pointer is never registered, so an empty wrapper has nothing to unregister in
    // Dispose.
    if (cPtr != global::System.IntPtr.Zero)
    {
        // Only owning wrappers are registered; a non-owning wrapper over the same address stays
        // out of the registry, which keeps RegisterWrapper and the UnregisterWrapper call in
        // Dispose paired one to one.
        if (cMemoryOwn)
            {
                global::OSGeo.MapGuide.MapApiPINVOKE.RegisterWrapper( cPtr, this );
            }
    }
  }

  /// <summary>
  /// Creates an empty, non-owning wrapper: the zero pointer skips registration, and Dispose deletes
  /// nothing for it.
  /// </summary>
  protected AcMapFeatureService() : this(global::System.IntPtr.Zero, false) {
  }

  /// <summary>
  /// The finalizer reuses Dispose, so a wrapper that was never disposed explicitly still releases
  /// an owned native object when collected.
  /// </summary>
  ~AcMapFeatureService() {
    Dispose();
  }

  /// <summary>
  /// Releases the native object at most once. Example: an explicit Dispose on an owning wrapper
  /// unregisters and deletes, zeroes swigCPtr and suppresses finalization; a later call finds
  /// swigCPtr zero and the flag false and only reaches base.Dispose.
  /// </summary>
  public override void Dispose() {
    if (swigCPtr != global::System.IntPtr.Zero && swigCMemOwn) {
      // The ownership flag is cleared before the native calls, so even if unregistering or
      // deleting throws, a repeat Dispose cannot delete the same address again.
      swigCMemOwn = false;
      // Unregistering comes before deletion, so the registry never holds an entry for an address
      // that has already been freed.
      global::OSGeo.MapGuide.MapApiPINVOKE.UnregisterWrapper( swigCPtr, this );
      global::OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapFeatureService(swigCPtr);
    }
    // Zeroed for owning and non-owning wrappers alike, so later calls on a disposed wrapper pass
    // IntPtr.Zero instead of a stale address.
    swigCPtr = global::System.IntPtr.Zero;
    // After an explicit Dispose the finalizer is no longer needed, and suppressing it avoids a
    // second pass through this method on the finalizer thread.
    global::System.GC.SuppressFinalize(this);
    // The base wrapper is disposed last, after this class has dealt with its own pointer and the
    // shared ownership flag.
    base.Dispose();
  }

  /// <summary>
  /// The feature events come in threes per operation: a "to be" event carrying
  /// AcMapFeatureToBeEventArgs, then a completed or a cancelled event carrying
  /// AcMapFeatureEventArgs.
  /// </summary>
  public event FeatureToBeInsertedHandler FeatureToBeInserted;
  /// <summary>
  /// Each On method is public, so any code holding the service can raise the event; the service
  /// itself is always passed as the sender.
  /// </summary>
  public void OnFeatureToBeInserted( AcMapFeatureToBeEventArgs args )
  {
      // With no subscribers the delegate field is null and nothing is raised; the same check
      // guards every On method in this class.
      if (FeatureToBeInserted != null)
          FeatureToBeInserted( this, args );
  }

  public event FeatureInsertedHandler FeatureInserted;
  public void OnFeatureInserted( AcMapFeatureEventArgs args )
  {
      if (FeatureInserted != null)
          FeatureInserted( this, args );
  }

  public event FeatureInsertCancelledHandler FeatureInsertCancelled;
  public void OnFeatureInsertCancelled( AcMapFeatureEventArgs args )
  {
      if (FeatureInsertCancelled != null)
          FeatureInsertCancelled( this, args );
  }

  public event FeatureToBeUpdatedHandler FeatureToBeUpdated;
  public void OnFeatureToBeUpdated( AcMapFeatureToBeEventArgs args )
  {
      if (FeatureToBeUpdated != null)
          FeatureToBeUpdated( this, args );
  }

  public event FeatureUpdatedHandler FeatureUpdated;
  public void OnFeatureUpdated( AcMapFeatureEventArgs args )
  {
      if (FeatureUpdated != null)
          FeatureUpdated( this, args );
  }

  public event FeatureUpdateCancelledHandler FeatureUpdateCancelled;
  public void OnFeatureUpdateCancelled( AcMapFeatureEventArgs args )
  {
      if (FeatureUpdateCancelled != null)
          FeatureUpdateCancelled( this, args );
  }

  /// <summary>
  /// Deletion follows the same before, done and cancelled pattern as insertion and update.
  /// </summary>
  public event FeatureToBeDeletedHandler FeatureToBeDeleted;
  public void OnFeatureToBeDeleted( AcMapFeatureToBeEventArgs args )
  {
      if (FeatureToBeDeleted != null)
          FeatureToBeDeleted( this, args );
  }

  public event FeatureDeletedHandler FeatureDeleted;
  public void OnFeatureDeleted( AcMapFeatureEventArgs args )
  {
      if (FeatureDeleted != null)
          FeatureDeleted( this, args );
  }

  public event FeatureDeleteCancelledHandler FeatureDeleteCancelled;
  public void OnFeatureDeleteCancelled( AcMapFeatureEventArgs args )
  {
      if (FeatureDeleteCancelled != null)
          FeatureDeleteCancelled( this, args );
  }

  /// <summary>
  /// Long-transaction activation has its own args types, AcMapLongTransactionToBeEventArgs before
  /// and AcMapLongTransactionEventArgs after or on cancel.
  /// </summary>
  public event LongTransactionToBeActivatedHandler LongTransactionToBeActivated;
  public void OnLongTransactionToBeActivated( AcMapLongTransactionToBeEventArgs args )
  {
      if (LongTransactionToBeActivated != null)
          LongTransactionToBeActivated( this, args );
  }

  public event LongTransactionActivatedHandler LongTransactionActivated;
  public void OnLongTransactionActivated( AcMapLongTransactionEventArgs args )
  {
      if (LongTransactionActivated != null)
          LongTransactionActivated( this, args );
  }

  public event LongTransactionActivateCancelledHandler LongTransactionActivateCancelled;
  public void OnLongTransactionActivateCancelled( AcMapLongTransactionEventArgs args )
  {
      if (LongTransactionActivateCancelled != null)
          LongTransactionActivateCancelled( this, args );
  }

  /// <summary>
  /// The four feature-source events pass an AcMapResourceEventArgs, named resource, instead of a
  /// feature or transaction args object.
  /// </summary>
  public event FeatureSourceAddedHandler FeatureSourceAdded;
  public void OnFeatureSourceAdded( AcMapResourceEventArgs resource )
  {
      if (FeatureSourceAdded != null)
          FeatureSourceAdded( this, resource );
  }

  public event FeatureSourceRemovedHandler FeatureSourceRemoved;
  public void OnFeatureSourceRemoved( AcMapResourceEventArgs resource )
  {
      if (FeatureSourceRemoved != null)
          FeatureSourceRemoved( this, resource );
  }

  public event FeatureSourceConnectedHandler FeatureSourceConnected;
  public void OnFeatureSourceConnected( AcMapResourceEventArgs resource )
  {
      if (FeatureSourceConnected != null)
          FeatureSourceConnected( this, resource );
  }

  public event FeatureSourceDisconnectedHandler FeatureSourceDisconnected;
  public void OnFeatureSourceDisconnected( AcMapResourceEventArgs resource )
  {
      if (FeatureSourceDisconnected != null)
          FeatureSourceDisconnected( this, resource );
  }

  /// <summary>
  /// Returns the provider list as a byte reader. Like every object-returning method here, a zero
  /// result pointer gives null rather than an empty reader.
  /// </summary>
  public override global::OSGeo.MapGuide.MgByteReader GetFeatureProviders() {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetFeatureProviders(swigCPtr);
    // createObject is given the runtime class id, namespace and class name read from cPtr, so the
    // object it builds can be a more derived wrapper than the declared return type; the cast then
    // checks it against that type.
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// The three strings are passed to native code unchanged; no checks are made on the managed side.
  /// </summary>
  public override global::OSGeo.MapGuide.MgStringCollection GetConnectionPropertyValues(string providerName, string propertyName, string partialConnString) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetConnectionPropertyValues(swigCPtr, providerName, propertyName, partialConnString);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgStringCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Tests a connection described by provider name and connection string; the overload below tests
  /// one from a stored resource. They reach two separate native entry points.
  /// </summary>
  public override bool TestConnection(string providerName, string connectionString) {
    bool ret = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_TestConnection__SWIG_0(swigCPtr, providerName, connectionString);
    return ret;
  }

  /// <summary>
  /// The resource wrapper is turned into its native pointer by MgResourceIdentifier.getCPtr before
  /// the call.
  /// </summary>
  public override bool TestConnection(global::OSGeo.MapGuide.MgResourceIdentifier resource) {
    bool ret = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_TestConnection__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return ret;
  }

  /// <summary>
  /// The one-argument form calls a separate native entry point from the overload that also takes a
  /// connection string.
  /// </summary>
  public override global::OSGeo.MapGuide.MgByteReader GetCapabilities(string providerName) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetCapabilities__SWIG_0(swigCPtr, providerName);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override global::OSGeo.MapGuide.MgByteReader GetCapabilities(string providerName, string connectionString) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetCapabilities__SWIG_1(swigCPtr, providerName, connectionString);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Returns the schemas of a feature source as a collection; the overload below narrows the result
  /// to the named classes in classNames.
  /// </summary>
  public override global::OSGeo.MapGuide.MgFeatureSchemaCollection DescribeSchema(global::OSGeo.MapGuide.MgResourceIdentifier resource, string schemaNam) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_DescribeSchema__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), schemaNam);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgFeatureSchemaCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override global::OSGeo.MapGuide.MgFeatureSchemaCollection DescribeSchema(global::OSGeo.MapGuide.MgResourceIdentifier resource, string schemaNam, global::OSGeo.MapGuide.MgStringCollection classNames) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_DescribeSchema__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), schemaNam, global::OSGeo.MapGuide.MgStringCollection.getCPtr(classNames));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgFeatureSchemaCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Returns the same schema description as DescribeSchema, but as XML text instead of a collection
  /// object.
  /// </summary>
  public override string DescribeSchemaAsXml(global::OSGeo.MapGuide.MgResourceIdentifier resource, string schemaNam) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_DescribeSchemaAsXml__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), schemaNam);
    // PtrToStringUni reads a null-terminated UTF-16 string and returns null for a zero pointer, so
    // a missing result surfaces as a null string.
    string ret = Marshal.PtrToStringUni(cPtr);
    // The text has already been copied into a managed string, so the native buffer is freed
    // straight away; FreeCoTaskMem does nothing for a zero pointer, and the buffer must have been
    // allocated with CoTaskMemAlloc on the native side.
    Marshal.FreeCoTaskMem(cPtr);
    return ret;
  }

  public override string DescribeSchemaAsXml(global::OSGeo.MapGuide.MgResourceIdentifier resource, string schemaNam, global::OSGeo.MapGuide.MgStringCollection classNames) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_DescribeSchemaAsXml__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), schemaNam, global::OSGeo.MapGuide.MgStringCollection.getCPtr(classNames));
    string ret = Marshal.PtrToStringUni(cPtr);
    Marshal.FreeCoTaskMem(cPtr);
    return ret;
  }

  /// <summary>
  /// Serialises a schema collection to XML, using the same copy-then-free handling of the returned
  /// buffer as DescribeSchemaAsXml.
  /// </summary>
  public override string SchemaToXml(global::OSGeo.MapGuide.MgFeatureSchemaCollection schema) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_SchemaToXml(swigCPtr, global::OSGeo.MapGuide.MgFeatureSchemaCollection.getCPtr(schema));
    string ret = Marshal.PtrToStringUni(cPtr);
    Marshal.FreeCoTaskMem(cPtr);
    return ret;
  }

  /// <summary>
  /// The reverse of SchemaToXml: parses XML text into a schema collection, which is null if the
  /// native call returns a zero pointer.
  /// </summary>
  public override global::OSGeo.MapGuide.MgFeatureSchemaCollection XmlToSchema(string xml) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_XmlToSchema(swigCPtr, xml);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgFeatureSchemaCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Returns nothing; the only result is the effect of the native call on the feature source.
  /// </summary>
  public override void ApplySchema(global::OSGeo.MapGuide.MgResourceIdentifier resource, global::OSGeo.MapGuide.MgFeatureSchema schema) {
    global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_ApplySchema(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), global::OSGeo.MapGuide.MgFeatureSchema.getCPtr(schema));
  }

  /// <summary>
  /// Runs a query against one feature class and returns a reader over the matching features; the
  /// overload further down also takes a coordinate system name.
  /// </summary>
  public override global::OSGeo.MapGuide.MgFeatureReader SelectFeatures(global::OSGeo.MapGuide.MgResourceIdentifier resource, string className, global::OSGeo.MapGuide.MgFeatureQueryOptions option) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_SelectFeatures__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), className, global::OSGeo.MapGuide.MgFeatureQueryOptions.getCPtr(option));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgFeatureReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Aggregate queries return a data reader rather than a feature reader, wrapped in the same way
  /// as the other object results.
  /// </summary>
  public override global::OSGeo.MapGuide.MgDataReader SelectAggregate(global::OSGeo.MapGuide.MgResourceIdentifier resource, string className, global::OSGeo.MapGuide.MgFeatureAggregateOptions option) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_SelectAggregate(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), className, global::OSGeo.MapGuide.MgFeatureAggregateOptions.getCPtr(option));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgDataReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Applies a batch of feature commands, with the bool choosing whether a transaction is used. The
  /// overload below takes an explicit transaction, and the two later virtual overloads add
  /// undo-recording and event flags.
  /// </summary>
  public override global::OSGeo.MapGuide.MgPropertyCollection UpdateFeatures(global::OSGeo.MapGuide.MgResourceIdentifier resource, global::OSGeo.MapGuide.MgFeatureCommandCollection commands, bool useTransaction) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_UpdateFeatures__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), global::OSGeo.MapGuide.MgFeatureCommandCollection.getCPtr(commands), useTransaction);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgPropertyCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override global::OSGeo.MapGuide.MgPropertyCollection UpdateFeatures(global::OSGeo.MapGuide.MgResourceIdentifier resource, global::OSGeo.MapGuide.MgFeatureCommandCollection commands, global::OSGeo.MapGuide.MgTransaction transaction) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_UpdateFeatures__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), global::OSGeo.MapGuide.MgFeatureCommandCollection.getCPtr(commands), global::OSGeo.MapGuide.MgTransaction.getCPtr(transaction));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgPropertyCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// The transaction returned here is the kind that can be passed to the transaction-taking
  /// overloads of UpdateFeatures, ExecuteSqlQuery and ExecuteSqlNonQuery.
  /// </summary>
  public override global::OSGeo.MapGuide.MgTransaction BeginTransaction(global::OSGeo.MapGuide.MgResourceIdentifier resource) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_BeginTransaction(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgTransaction)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Runs a SQL query against the feature source and returns a SQL data reader; the four-argument
  /// overload adds parameters and a transaction.
  /// </summary>
  public override global::OSGeo.MapGuide.MgSqlDataReader ExecuteSqlQuery(global::OSGeo.MapGuide.MgResourceIdentifier resource, string sqlStatement) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_ExecuteSqlQuery__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), sqlStatement);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgSqlDataReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Parameters and transaction go to native code as their getCPtr pointers.
  /// </summary>
  public override global::OSGeo.MapGuide.MgSqlDataReader ExecuteSqlQuery(global::OSGeo.MapGuide.MgResourceIdentifier resource, string sqlStatement, global::OSGeo.MapGuide.MgParameterCollection parameters, global::OSGeo.MapGuide.MgTransaction transaction) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_ExecuteSqlQuery__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), sqlStatement, global::OSGeo.MapGuide.MgParameterCollection.getCPtr(parameters), global::OSGeo.MapGuide.MgTransaction.getCPtr(transaction));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgSqlDataReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Returns the native call's integer result as it stands, with no conversion.
  /// </summary>
  public override int ExecuteSqlNonQuery(global::OSGeo.MapGuide.MgResourceIdentifier resource, string sqlNonSelectStatement) {
    int ret = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_ExecuteSqlNonQuery__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), sqlNonSelectStatement);
    return ret;
  }

  public override int ExecuteSqlNonQuery(global::OSGeo.MapGuide.MgResourceIdentifier resource, string sqlNonSelectStatement, global::OSGeo.MapGuide.MgParameterCollection parameters, global::OSGeo.MapGuide.MgTransaction transaction) {
    int ret = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_ExecuteSqlNonQuery__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), sqlNonSelectStatement, global::OSGeo.MapGuide.MgParameterCollection.getCPtr(parameters), global::OSGeo.MapGuide.MgTransaction.getCPtr(transaction));
    return ret;
  }

  /// <summary>
  /// bActiveOnly is passed through to the native call to limit which spatial contexts are listed.
  /// </summary>
  public override global::OSGeo.MapGuide.MgSpatialContextReader GetSpatialContexts(global::OSGeo.MapGuide.MgResourceIdentifier resource, bool bActiveOnly) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetSpatialContexts(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), bActiveOnly);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgSpatialContextReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override global::OSGeo.MapGuide.MgLongTransactionReader GetLongTransactions(global::OSGeo.MapGuide.MgResourceIdentifier resource, bool bActiveOnly) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetLongTransactions(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), bActiveOnly);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgLongTransactionReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Sets the named long transaction on a feature source and returns the native call's bool result.
  /// </summary>
  public override bool SetLongTransaction(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId, string longTransactionName) {
    bool ret = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_SetLongTransaction(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId), longTransactionName);
    return ret;
  }

  /// <summary>
  /// Lists schema names as strings; GetClasses below lists class names within one schema and
  /// GetClassDefinition fetches one class.
  /// </summary>
  public override global::OSGeo.MapGuide.MgStringCollection GetSchemas(global::OSGeo.MapGuide.MgResourceIdentifier resourc) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetSchemas(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resourc));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgStringCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override global::OSGeo.MapGuide.MgStringCollection GetClasses(global::OSGeo.MapGuide.MgResourceIdentifier resource, string schemaNam) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetClasses(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), schemaNam);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgStringCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// The class is identified by resource, schema name and class name together.
  /// </summary>
  public override global::OSGeo.MapGuide.MgClassDefinition GetClassDefinition(global::OSGeo.MapGuide.MgResourceIdentifier resource, string schemaName, string className) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetClassDefinition(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), schemaName, className);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgClassDefinition)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Builds a new feature source from sourceParams; nothing is returned.
  /// </summary>
  public override void CreateFeatureSource(global::OSGeo.MapGuide.MgResourceIdentifier resource, global::OSGeo.MapGuide.MgFeatureSourceParams sourceParams) {
    global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_CreateFeatureSource(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), global::OSGeo.MapGuide.MgFeatureSourceParams.getCPtr(sourceParams));
  }

  /// <summary>
  /// Returns a feature type description as a byte reader; the overload below adds a namespace
  /// prefix and URL.
  /// </summary>
  public override global::OSGeo.MapGuide.MgByteReader DescribeWfsFeatureType(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId, global::OSGeo.MapGuide.MgStringCollection featureClasses) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_DescribeWfsFeatureType__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId), global::OSGeo.MapGuide.MgStringCollection.getCPtr(featureClasses));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override global::OSGeo.MapGuide.MgByteReader DescribeWfsFeatureType(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId, global::OSGeo.MapGuide.MgStringCollection featureClasses, string namespacePrefix, string namespaceUrl) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_DescribeWfsFeatureType__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId), global::OSGeo.MapGuide.MgStringCollection.getCPtr(featureClasses), namespacePrefix, namespaceUrl);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Returns features as a byte reader. Three overloads reach three separate native entry points,
  /// each adding arguments: version and output format, then sort criteria and namespace prefix and
  /// URL.
  /// </summary>
  public override global::OSGeo.MapGuide.MgByteReader GetWfsFeature(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId, string featureClass, global::OSGeo.MapGuide.MgStringCollection requiredProperties, string srs, string filter, int maxFeatures) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetWfsFeature__SWIG_0(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId), featureClass, global::OSGeo.MapGuide.MgStringCollection.getCPtr(requiredProperties), srs, filter, maxFeatures);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Declared virtual rather than override, so this eight-argument form starts a new overridable
  /// member in this class instead of replacing one from the base.
  /// </summary>
  public virtual global::OSGeo.MapGuide.MgByteReader GetWfsFeature(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId, string featureClass, global::OSGeo.MapGuide.MgStringCollection requiredProperties, string srs, string filter, int maxFeatures, string wfsVersion, string outputFormat) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetWfsFeature__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId), featureClass, global::OSGeo.MapGuide.MgStringCollection.getCPtr(requiredProperties), srs, filter, maxFeatures, wfsVersion, outputFormat);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// The longest form adds sort criteria and namespace arguments on top of the version and output
  /// format.
  /// </summary>
  public override global::OSGeo.MapGuide.MgByteReader GetWfsFeature(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId, string featureClass, global::OSGeo.MapGuide.MgStringCollection requiredProperties, string srs, string filter, int maxFeatures, string wfsVersion, string outputFormat, string sortCriteria, string namespacePrefix, string namespaceUrl) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetWfsFeature__SWIG_2(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId), featureClass, global::OSGeo.MapGuide.MgStringCollection.getCPtr(requiredProperties), srs, filter, maxFeatures, wfsVersion, outputFormat, sortCriteria, namespacePrefix, namespaceUrl);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Lists data stores for a provider from a partial connection string, returned as a byte reader.
  /// </summary>
  public override global::OSGeo.MapGuide.MgByteReader EnumerateDataStores(string providerName, string partialConnString) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_EnumerateDataStores(swigCPtr, providerName, partialConnString);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Takes the same provider name and partial connection string as EnumerateDataStores and returns
  /// the schema mapping as a byte reader.
  /// </summary>
  public override global::OSGeo.MapGuide.MgByteReader GetSchemaMapping(string providerName, string partialConnString) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetSchemaMapping(swigCPtr, providerName, partialConnString);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgByteReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Like the three-argument SelectFeatures but also passes a coordinate system name, through a
  /// separate native entry point.
  /// </summary>
  public override global::OSGeo.MapGuide.MgFeatureReader SelectFeatures(global::OSGeo.MapGuide.MgResourceIdentifier resource, string className, global::OSGeo.MapGuide.MgFeatureQueryOptions options, string coordinateSystem) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_SelectFeatures__SWIG_1(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), className, global::OSGeo.MapGuide.MgFeatureQueryOptions.getCPtr(options), coordinateSystem);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgFeatureReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Takes the same arguments as the three-argument SelectFeatures and returns a feature reader
  /// from its own native entry point.
  /// </summary>
  public override global::OSGeo.MapGuide.MgFeatureReader GetLockedFeatures(global::OSGeo.MapGuide.MgResourceIdentifier resource, string className, global::OSGeo.MapGuide.MgFeatureQueryOptions options) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetLockedFeatures(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), className, global::OSGeo.MapGuide.MgFeatureQueryOptions.getCPtr(options));
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgFeatureReader)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// BindConnection and UnbindConnection are new virtual members of this class; each passes only
  /// the feature source's pointer and returns nothing.
  /// </summary>
  public virtual void BindConnection(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId) {
    global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_BindConnection(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId));
  }

  public virtual void UnbindConnection(global::OSGeo.MapGuide.MgResourceIdentifier featureSourceId) {
    global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_UnbindConnection(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(featureSourceId));
  }
  /// <summary>
  /// Returns the connection's native address as a long rather than an IntPtr; GetFdoConnection
  /// turns it into a managed connection.
  /// </summary>
  internal virtual long GetFdoConnectionInternal(global::OSGeo.MapGuide.MgResourceIdentifier resource) {
    long ret = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_GetFdoConnectionInternal(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return ret;
  }

  /// <summary>
  /// Internal like GetFdoConnectionInternal, and returns the native bool for the given resource as
  /// it stands.
  /// </summary>
  internal bool IsConnectedInternal(global::OSGeo.MapGuide.MgResourceIdentifier resource) {
    bool ret = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_IsConnectedInternal(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return ret;
  }

  /// <summary>
  /// Adds bRecordForUndo and bFireEvents to the bool-transaction form of UpdateFeatures; both flags
  /// are passed to native code unchanged.
  /// </summary>
  public virtual global::OSGeo.MapGuide.MgPropertyCollection UpdateFeatures(global::OSGeo.MapGuide.MgResourceIdentifier resource, global::OSGeo.MapGuide.MgFeatureCommandCollection commands, bool useTransaction, bool bRecordForUndo, bool bFireEvents) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_UpdateFeatures__SWIG_2(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), global::OSGeo.MapGuide.MgFeatureCommandCollection.getCPtr(commands), useTransaction, bRecordForUndo, bFireEvents);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgPropertyCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// The explicit-transaction counterpart of the overload above, carrying the same two extra flags.
  /// </summary>
  public virtual global::OSGeo.MapGuide.MgPropertyCollection UpdateFeatures(global::OSGeo.MapGuide.MgResourceIdentifier resource, global::OSGeo.MapGuide.MgFeatureCommandCollection commands, global::OSGeo.MapGuide.MgTransaction transaction, bool bRecordForUndo, bool bFireEvents) {
    global::System.IntPtr cPtr = global::OSGeo.MapGuide.MapApiPINVOKE.AcMapFeatureService_UpdateFeatures__SWIG_3(swigCPtr, global::OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), global::OSGeo.MapGuide.MgFeatureCommandCollection.getCPtr(commands), global::OSGeo.MapGuide.MgTransaction.getCPtr(transaction), bRecordForUndo, bFireEvents);
    return (cPtr == global::System.IntPtr.Zero) ? null : (global::OSGeo.MapGuide.MgPropertyCollection)global::OSGeo.MapGuide.MapApiPINVOKE.createObject(global::OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), global::OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Builds a managed FDO connection around the native connection for a resource, returning null if
  /// IConnectionImp has no public instance constructor.
  /// </summary>
  public virtual global::OSGeo.FDO.Connections.IConnection GetFdoConnection(global::OSGeo.MapGuide.MgResourceIdentifier resource) {
	// The long address from the internal call is later turned into an IntPtr for the wrapper
	// constructor.
	long connPointer = GetFdoConnectionInternal(resource);

	Type ctype = typeof(OSGeo.FDO.Connections.IConnectionImp);
	// Looks up public instance constructors by reflection instead of calling a constructor
	// directly.
	System.Reflection.ConstructorInfo[] ctors = ctype.GetConstructors(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public);
	if (ctors.Length == 0) return null;
	// The first constructor found is called with the address and true, so it must take an IntPtr
	// and a bool; any other signature makes Invoke throw.
	OSGeo.FDO.Connections.IConnectionImp conn = (OSGeo.FDO.Connections.IConnectionImp)ctors[0].Invoke(new object[] { new System.IntPtr(connPointer), true });

	// The connection is returned without any managed-side check of the address it was given.
	return conn;
  }

}
}
