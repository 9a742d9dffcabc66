/*
 * Exposes a native editing service to managed code: it raises managed events for digitizing, grip
 * editing, create commands, context menus and bulk commands, and forwards point, line string and
 * polygon acquisition requests to native calls. Each event keeps its handlers in a private
 * delegate field that is changed under lock(this), and a matching public On method invokes them
 * with the service as sender. GetInstance caches a wrapper per native pointer in a static table,
 * so repeated calls return the same object and handlers attached to it stay attached. Owned
 * wrappers are registered with MapApiPINVOKE on construction and unregistered in Dispose before
 * the native object is deleted.
 */
namespace Autodesk.Gis.Map.Platform.Internal {
using System;
using MapApiPINVOKE = OSGeo.MapGuide.MapApiPINVOKE;

public class AcMapEditingService : OSGeo.MapGuide.MgService {
  private IntPtr swigCPtr;
  /// <summary>
  /// Backing delegate for FeatureToBeDigitized; each field from here through
  /// isEditingCloningSupported backs the event of the matching name and stays null while no handler
  /// is attached.
  /// </summary>
  private FeatureToBeDigitizedHandler featureToBeDigitized;
  private FeatureDigitizedHandler featureDigitized;
  private FeatureDigitizeCanceledHandler featureDigitizeCanceled;
  private FeatureDigitizeUpdatedHandler featureDigitizeUpdated;
  private FeatureToBeGripEditedHandler featureToBeGripEdited;
  private GripEditBeginHandler gripEditBegin;
  private GripEditDragHandler gripEditDrag;
  private GripEditEndHandler gripEditEnd;
  private CreateCommandInvokedHandler createCommandInvoked;
  private MapAppendContextMenuHandler mapAppendContextMenu;
  private BulkCommandStartedHandler bulkCommandStarted;
  private BulkCommandEndedOrCancelledHandler bulkCommandEndedOrCancelled;
  private BulkFeaturesToBeErasedHandler bulkFeaturesToBeErased;
  private IsEditingCloningSupportedHandler isEditingCloningSupported;

  /// <summary>
  /// Maps a native service pointer to the wrapper GetInstance built for it; because the table is
  /// static, cached wrappers stay reachable and are not finalized while they are in it.
  /// </summary>
  private static System.Collections.Hashtable g_htEditingService = new System.Collections.Hashtable();

  public AcMapEditingService(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapEditingServiceToMgService(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
    // Only a nonzero, owned pointer is registered, which is the same test Dispose uses before
    // unregistering it.
    if (cPtr != IntPtr.Zero ) {
      if (cMemoryOwn)
        MapApiPINVOKE.RegisterWrapper(cPtr, this);
    }
  }

  public static new IntPtr getCPtr(AcMapEditingService obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }
  
  /// <summary>
  /// Wraps a zero, unowned pointer, so neither registration nor the native delete happens for this
  /// instance.
  /// </summary>
  protected AcMapEditingService() : this(IntPtr.Zero, false) {
  }

  ~AcMapEditingService() {
    Dispose();
  }
  
  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      
        // Unregistering happens while swigCPtr still holds the pointer the wrapper was registered
        // under, and before that native object is deleted.
        MapApiPINVOKE.UnregisterWrapper(swigCPtr, this);
      MapApiPINVOKE.delete_AcMapEditingService(swigCPtr);
    }
    // Runs for unowned wrappers too, so after Dispose this instance passes a zero pointer to any
    // native call it makes.
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public event FeatureToBeDigitizedHandler FeatureToBeDigitized
  {
    add
    {
      // Locking on the instance serializes concurrent subscribe and unsubscribe calls; += and -=
      // replace the field with a new combined delegate rather than changing the old one.
      lock(this) 
      {
        featureToBeDigitized += value;
      }
    }
    remove
    {
      lock(this) 
      {
        featureToBeDigitized -= value;
      }
    }
  }

  /// <summary>
  /// Calls the attached FeatureToBeDigitized handlers with this service as sender and the given
  /// args; with no handler attached it does nothing. The other On methods below follow the same
  /// pattern for their own events.
  /// </summary>
  public void OnFeatureToBeDigitized(AcMapEditingEventArgs args)
  {
    if (featureToBeDigitized != null)
    {
      featureToBeDigitized(this, args );
    }
  }

  public event FeatureDigitizedHandler FeatureDigitized
  {
    add
    {
      lock(this) 
      {
        featureDigitized += value;
      }
    }
    remove
    {
      lock(this) 
      {
        featureDigitized -= value;
      }
    }
  }

  public void OnFeatureDigitized(AcMapEditingEventArgs args)
  {
    if (featureDigitized != null)
    {
      featureDigitized(this, args );
    }
  }

  public event FeatureDigitizeCanceledHandler FeatureDigitizeCanceled
  {
    add
    {
      lock(this) 
      {
        featureDigitizeCanceled += value;
      }
    }
    remove
    {
      lock(this) 
      {
        featureDigitizeCanceled -= value;
      }
    }
  }

  public void OnFeatureDigitizeCanceled(AcMapEditingEventArgs args)
  {
    if (featureDigitizeCanceled != null)
    {
      featureDigitizeCanceled(this, args );
    }
  }

  public event FeatureDigitizeUpdatedHandler FeatureDigitizeUpdated
  {
    add
    {
      lock(this) 
      {
        featureDigitizeUpdated += value;
      }
    }
    remove
    {
      lock(this) 
      {
        featureDigitizeUpdated -= value;
      }
    }
  }

  public void OnFeatureDigitizeUpdated(AcMapEditingEventArgs args)
  {
    if (featureDigitizeUpdated != null)
    {
      featureDigitizeUpdated(this, args );
    }
  }

  public event FeatureToBeGripEditedHandler FeatureToBeGripEdited
  {
    add
    {
      lock(this) 
      {
        featureToBeGripEdited += value;
      }
    }
    remove
    {
      lock(this) 
      {
        featureToBeGripEdited -= value;
      }
    }
  }

  /// <summary>
  /// Grip-edit notifications take AcMapGripEditEventArgs, while the four digitizing notifications
  /// above take AcMapEditingEventArgs.
  /// </summary>
  public void OnFeatureToBeGripEdited(AcMapGripEditEventArgs args)
  {
    if (featureToBeGripEdited != null)
    {
      featureToBeGripEdited(this, args );
    }
  }

  public event GripEditBeginHandler GripEditBegin
  {
    add
    {
      lock(this) 
      {
        gripEditBegin += value;
      }
    }
    remove
    {
      lock(this) 
      {
        gripEditBegin -= value;
      }
    }
  }

  public void OnGripEditBegin(AcMapGripEditEventArgs args)
  {
    if (gripEditBegin != null)
    {
      gripEditBegin(this, args );
    }
  }

  public event GripEditDragHandler GripEditDrag
  {
    add
    {
      lock(this) 
      {
        gripEditDrag += value;
      }
    }
    remove
    {
      lock(this) 
      {
        gripEditDrag -= value;
      }
    }
  }

  public void OnGripEditDrag(AcMapGripEditEventArgs args)
  {
    if (gripEditDrag != null)
    {
      gripEditDrag(this, args );
    }
  }

  public event GripEditEndHandler GripEditEnd
  {
    add
    {
      lock(this) 
      {
        gripEditEnd += value;
      }
    }
    remove
    {
      lock(this) 
      {
        gripEditEnd -= value;
      }
    }
  }

  public void OnGripEditEnd(AcMapGripEditEventArgs args)
  {
    if (gripEditEnd != null)
    {
      gripEditEnd(this, args );
    }
  }

  public event CreateCommandInvokedHandler CreateCommandInvoked
  {
    add
    {
      lock(this) 
      {
        createCommandInvoked += value;
      }
    }
    remove
    {
      lock(this) 
      {
        createCommandInvoked -= value;
      }
    }
  }

  /// <summary>
  /// Raised with AcMapCommandInvokedEventArgs; the args object is passed through to handlers
  /// unchanged.
  /// </summary>
  public void OnCreateCommandInvoked(AcMapCommandInvokedEventArgs args)
  {
    if (createCommandInvoked != null)
    {
      createCommandInvoked(this, args );
    }
  }

  public event MapAppendContextMenuHandler MapAppendContextMenu
  {
    add
    {
      lock(this) 
      {
        mapAppendContextMenu += value;
      }
    }
    remove
    {
      lock(this) 
      {
        mapAppendContextMenu -= value;
      }
    }
  }

  /// <summary>
  /// Handlers for the context menu event receive AcMapContextMenuItemEventArgs exactly as the
  /// caller built it.
  /// </summary>
  public void OnMapAppendContextMenu(AcMapContextMenuItemEventArgs args)
  {
    if (mapAppendContextMenu != null)
    {
      mapAppendContextMenu(this, args );
    }
  }

  public event BulkCommandStartedHandler BulkCommandStarted
  {
    add
    {
      lock(this) 
      {
        bulkCommandStarted += value;
      }
    }
    remove
    {
      lock(this) 
      {
        bulkCommandStarted -= value;
      }
    }
  }

  /// <summary>
  /// BulkCommandStarted and BulkCommandEndedOrCancelled share AcMapBulkCommandEventArgs, so one
  /// handler method can serve both events.
  /// </summary>
  public void OnBulkCommandStarted(AcMapBulkCommandEventArgs args)
  {
    if (bulkCommandStarted != null)
    {
      bulkCommandStarted(this, args );
    }
  }

  public event BulkCommandEndedOrCancelledHandler BulkCommandEndedOrCancelled
  {
    add
    {
      lock(this) 
      {
        bulkCommandEndedOrCancelled += value;
      }
    }
    remove
    {
      lock(this) 
      {
        bulkCommandEndedOrCancelled -= value;
      }
    }
  }

  public void OnBulkCommandEndedOrCancelled(AcMapBulkCommandEventArgs args)
  {
    if (bulkCommandEndedOrCancelled != null)
    {
      bulkCommandEndedOrCancelled(this, args );
    }
  }

  public event BulkFeaturesToBeErasedHandler BulkFeaturesToBeErased
  {
    add
    {
      lock(this) 
      {
        bulkFeaturesToBeErased += value;
      }
    }
    remove
    {
      lock(this) 
      {
        bulkFeaturesToBeErased -= value;
      }
    }
  }

  /// <summary>
  /// Raised with its own args type, AcMapBulkFeaturesToBeErasedEventArgs, separate from the start
  /// and end events.
  /// </summary>
  public void OnBulkFeaturesToBeErased(AcMapBulkFeaturesToBeErasedEventArgs args)
  {
    if (bulkFeaturesToBeErased != null)
    {
      bulkFeaturesToBeErased(this, args );
    }
  }

  public event IsEditingCloningSupportedHandler IsEditingCloningSupported
  {
    add
    {
      lock(this) 
      {
        isEditingCloningSupported += value;
      }
    }
    remove
    {
      lock(this) 
      {
        isEditingCloningSupported -= value;
      }
    }
  }

  public void OnIsEditingCloningSupported(AcMapEditingCloningSupportedEventArgs args)
  {
    if (isEditingCloningSupported != null)
    {
      isEditingCloningSupported(this, args );
    }
  }


  /// <summary>
  /// Passes the layer, property values, prompt text and options straight to the native call and
  /// returns its integer result unchanged; a null options object arrives as a zero pointer through
  /// getCPtr.
  /// </summary>
  public int AcquirePoint(AcMapLayer pFeatureLayer, OSGeo.MapGuide.MgPropertyCollection properties, string prompt, AcMapFeatureAcquisitionOptions pOptions) {
    int result = MapApiPINVOKE.AcMapEditingService_AcquirePoint(swigCPtr, AcMapLayer.getCPtr(pFeatureLayer), OSGeo.MapGuide.MgPropertyCollection.getCPtr(properties), prompt, AcMapFeatureAcquisitionOptions.getCPtr(pOptions));
    return result;
  }

  /// <summary>
  /// Same argument handling as AcquirePoint, sent to the native line string acquisition call.
  /// </summary>
  public int AcquireLineString(AcMapLayer pFeatureLayer, OSGeo.MapGuide.MgPropertyCollection properties, string prompt, AcMapFeatureAcquisitionOptions pOptions) {
    int result = MapApiPINVOKE.AcMapEditingService_AcquireLineString(swigCPtr, AcMapLayer.getCPtr(pFeatureLayer), OSGeo.MapGuide.MgPropertyCollection.getCPtr(properties), prompt, AcMapFeatureAcquisitionOptions.getCPtr(pOptions));
    return result;
  }

  /// <summary>
  /// Same argument handling as AcquirePoint, sent to the native polygon acquisition call.
  /// </summary>
  public int AcquirePolygon(AcMapLayer pFeatureLayer, OSGeo.MapGuide.MgPropertyCollection properties, string prompt, AcMapFeatureAcquisitionOptions pOptions) {
    int result = MapApiPINVOKE.AcMapEditingService_AcquirePolygon(swigCPtr, AcMapLayer.getCPtr(pFeatureLayer), OSGeo.MapGuide.MgPropertyCollection.getCPtr(properties), prompt, AcMapFeatureAcquisitionOptions.getCPtr(pOptions));
    return result;
  }

  /// <summary>
  /// Unlike GetInstance, this ignores the cache and builds a fresh owning wrapper on every call, so
  /// two calls give two distinct managed objects.
  /// </summary>
  internal static AcMapEditingService GetInstanceInternal() {
    IntPtr cPtr = MapApiPINVOKE.AcMapEditingService_GetInstanceInternal();
    return (cPtr == IntPtr.Zero) ? null : (AcMapEditingService)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  internal void FireDigitizeNotificationInternal(OSGeo.MapGuide.MgResourceIdentifier resource, OSGeo.MapGuide.MgClassDefinition classDefinition, OSGeo.MapGuide.MgPropertyCollection propertyCol, AcMapIdentityCollection identityCol, int info) {
    MapApiPINVOKE.AcMapEditingService_FireDigitizeNotificationInternal(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), OSGeo.MapGuide.MgClassDefinition.getCPtr(classDefinition), OSGeo.MapGuide.MgPropertyCollection.getCPtr(propertyCol), AcMapIdentityCollection.getCPtr(identityCol), info);
  }

  /// <summary>
  /// Example: the first call gets native pointer P, finds no entry, wraps P and stores the wrapper
  /// under P; a later call that gets P back returns that same wrapper. A zero pointer stores null
  /// under IntPtr.Zero, so later zero results return null from the table.
  /// </summary>
  public static AcMapEditingService GetInstance() {
    AcMapEditingService service = null;
    IntPtr cPtr = MapApiPINVOKE.AcMapEditingService_GetInstanceInternal();
    if (g_htEditingService.Contains(cPtr)) {
      service = (AcMapEditingService)g_htEditingService[cPtr];
    } else {
      service = (cPtr == IntPtr.Zero) ? null : (AcMapEditingService)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
      g_htEditingService[cPtr] = service;
    }
    return service;
  }

  /// <summary>
  /// Forwards all five arguments unchanged to FireDigitizeNotificationInternal, which hands them to
  /// the native side as pointers plus the info integer.
  /// </summary>
  public void FireDigitizeNotification(OSGeo.MapGuide.MgResourceIdentifier resource, OSGeo.MapGuide.MgClassDefinition classDefinition, OSGeo.MapGuide.MgPropertyCollection propertyCol, AcMapIdentityCollection identityCol, int info) {
    FireDigitizeNotificationInternal(resource, classDefinition, propertyCol, identityCol, info);
  }

  /// <summary>
  /// Each member is given an explicit integer, so reordering the members would not change their
  /// values.
  /// </summary>
  public enum DigitizeReturnCodes {
    eOk = 0,
    eCancel = 1,
    eError = 2,
    eApplicationBlocked = 3
  }

  public enum MapActionTypes {
    kPoint = 0,
    kLineString = 1,
    kPolygon = 2,
    kMultiPoint = 3,
    kMultiLineString = 4,
    kMultiPolygon = 5,
    kLabel = 6,
    kFromGeom = 7
  }

}

}
