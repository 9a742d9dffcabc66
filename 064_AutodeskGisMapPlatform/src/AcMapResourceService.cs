/*
 * Wraps a native resource service, forwarding each repository and resource operation to a matching
 * native function and exposing nine resource lifecycle events. An owned wrapper registers itself
 * against its native pointer on construction and unregisters in Dispose before the native object
 * is deleted. Arguments go to native code as raw pointers, so a null argument arrives as a zero
 * pointer. Operations that return data wrap the native result in an owning wrapper, or return null
 * for a zero result. The On methods only raise the events; nothing in this class calls them.
 */
namespace Autodesk.Gis.Map.Platform {
using System;

public class AcMapResourceService : OSGeo.MapGuide.MgResourceService {
  private IntPtr swigCPtr;

  /// <summary>
  /// The base resource-service wrapper receives the pointer converted to its own native type; this
  /// class keeps the original pointer for the overrides below.
  /// </summary>
  public AcMapResourceService(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceServiceToMgResourceService(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
    // Only a non-zero, owned pointer is registered, which matches the condition under which
    // Dispose unregisters it; the protected constructor therefore registers nothing.
    if (cPtr != IntPtr.Zero) {
      if (cMemoryOwn) {
        OSGeo.MapGuide.MapApiPINVOKE.RegisterWrapper(cPtr, this);
      }
    }
  }

  protected AcMapResourceService() : this(IntPtr.Zero, false) {
  }

  ~AcMapResourceService() {
    Dispose();
  }

  public override void Dispose() {
    // Unregistering comes before the native delete so the registration never refers to a freed
    // pointer, and clearing the inherited ownership flag first keeps a repeated Dispose or the
    // base Dispose from deleting the object twice.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.UnregisterWrapper(swigCPtr, this);
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapResourceService(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    // After Dispose has run, the finalizer has nothing left to do, since the native object is
    // either released or not owned.
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  /// <summary>
  /// Static so it can accept null and return IntPtr.Zero, which is how a null argument is passed on
  /// to native code.
  /// </summary>
  public static IntPtr getCPtr(AcMapResourceService obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Every event here follows one pattern: a public On method raises it with this service as sender
  /// and the given AcMapResourceEventArgs.
  /// </summary>
  public event ResourceToBeAddedHandler ResourceToBeAdded;
  
  /// <summary>
  /// The null check makes raising with no subscribers a silent no-op instead of a
  /// NullReferenceException.
  /// </summary>
  public void OnResourceToBeAdded(AcMapResourceEventArgs args) {
    if (ResourceToBeAdded != null)
      ResourceToBeAdded(this, args);
  }

  /// <summary>
  /// The addition, modification and removal groups each have a to-be, a cancelled and a completed
  /// event; which one fires depends on whichever caller invokes the On method, not on this class.
  /// </summary>
  public event ResourceAdditionCancelledHandler ResourceAdditionCancelled;
  
  public void OnResourceAdditionCancelled(AcMapResourceEventArgs args) {
    if (ResourceAdditionCancelled != null)
      ResourceAdditionCancelled(this, args);
  }

  public event ResourceAddedHandler ResourceAdded;
  
  public void OnResourceAdded(AcMapResourceEventArgs args) {
    if (ResourceAdded != null)
      ResourceAdded(this, args);
  }

  /// <summary>
  /// Modification events use the same AcMapResourceEventArgs as the others, so handlers read the
  /// affected resource through its ResourceIdentifier.
  /// </summary>
  public event ResourceToBeModifiedHandler ResourceToBeModified;
  
  public void OnResourceToBeModified(AcMapResourceEventArgs args) {
    if (ResourceToBeModified != null)
      ResourceToBeModified(this, args);
  }

  public event ResourceModificationCancelledHandler ResourceModificationCancelled;
  
  public void OnResourceModificationCancelled(AcMapResourceEventArgs args) {
    if (ResourceModificationCancelled != null)
      ResourceModificationCancelled(this, args);
  }

  public event ResourceModifiedHandler ResourceModified;
  
  public void OnResourceModified(AcMapResourceEventArgs args) {
    if (ResourceModified != null)
      ResourceModified(this, args);
  }

  /// <summary>
  /// The args object is passed unchanged to every subscribed handler, so all of them see the same
  /// identifier.
  /// </summary>
  public event ResourceToBeRemovedHandler ResourceToBeRemoved;
  
  public void OnResourceToBeRemoved(AcMapResourceEventArgs args) {
    if (ResourceToBeRemoved != null)
      ResourceToBeRemoved(this, args);
  }

  public event ResourceRemovalCancelledHandler ResourceRemovalCancelled;
  
  public void OnResourceRemovalCancelled(AcMapResourceEventArgs args) {
    if (ResourceRemovalCancelled != null)
      ResourceRemovalCancelled(this, args);
  }

  public event ResourceRemovedHandler ResourceRemoved;
  
  public void OnResourceRemoved(AcMapResourceEventArgs args) {
    if (ResourceRemoved != null)
      ResourceRemoved(this, args);
  }

  /// <summary>
  /// Passes the service pointer first, then the resource and both readers as raw pointers; a null
  /// reader arrives as a zero pointer.
  /// </summary>
  public override void UpdateRepository(OSGeo.MapGuide.MgResourceIdentifier resource,  OSGeo.MapGuide.MgByteReader content,  OSGeo.MapGuide.MgByteReader header) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_UpdateRepository(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), OSGeo.MapGuide.MgByteReader.getCPtr(content), OSGeo.MapGuide.MgByteReader.getCPtr(header));
  }

  public override void ApplyResourcePackage(OSGeo.MapGuide.MgByteReader resourcePackage) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_ApplyResourcePackage(swigCPtr, OSGeo.MapGuide.MgByteReader.getCPtr(resourcePackage));
  }

  public override void SetResource(OSGeo.MapGuide.MgResourceIdentifier resource,  OSGeo.MapGuide.MgByteReader content,  OSGeo.MapGuide.MgByteReader header) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_SetResource(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), OSGeo.MapGuide.MgByteReader.getCPtr(content), OSGeo.MapGuide.MgByteReader.getCPtr(header));
  }

  public override void DeleteResource(OSGeo.MapGuide.MgResourceIdentifier resource) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_DeleteResource(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
  }

  /// <summary>
  /// The overwrite flag is passed straight through, so replacing an existing destination is decided
  /// in native code.
  /// </summary>
  public override void MoveResource(OSGeo.MapGuide.MgResourceIdentifier sourceResource,  OSGeo.MapGuide.MgResourceIdentifier destResource, bool overwrite) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_MoveResource(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(sourceResource), OSGeo.MapGuide.MgResourceIdentifier.getCPtr(destResource), overwrite);
  }

  /// <summary>
  /// The native bool is returned directly; no wrapper is created.
  /// </summary>
  public override bool ResourceExists(OSGeo.MapGuide.MgResourceIdentifier resource) {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_ResourceExists(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
  }

  public override void CopyResource(OSGeo.MapGuide.MgResourceIdentifier sourceResource,  OSGeo.MapGuide.MgResourceIdentifier destResource, bool overwrite) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_CopyResource(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(sourceResource), OSGeo.MapGuide.MgResourceIdentifier.getCPtr(destResource), overwrite);
  }

  /// <summary>
  /// The native reader comes back in an owning wrapper of the class createObject selects; a zero
  /// pointer becomes null.
  /// </summary>
  public override OSGeo.MapGuide.MgByteReader GetResourceHeader(OSGeo.MapGuide.MgResourceIdentifier resource) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_GetResourceHeader(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// The owner string and the includeDescendants flag are passed through as given.
  /// </summary>
  public override void ChangeResourceOwner(OSGeo.MapGuide.MgResourceIdentifier resource, string owner, bool includeDescendants) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_ChangeResourceOwner(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), owner, includeDescendants);
  }

  public override void InheritPermissionsFrom(OSGeo.MapGuide.MgResourceIdentifier resource) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_InheritPermissionsFrom(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
  }

  /// <summary>
  /// dataName and dataType are marshalled as strings, while data is passed by pointer.
  /// </summary>
  public override void SetResourceData(OSGeo.MapGuide.MgResourceIdentifier resource, string dataName, string dataType, OSGeo.MapGuide.MgByteReader data) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_SetResourceData(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), dataName, dataType, OSGeo.MapGuide.MgByteReader.getCPtr(data));
  }

  public override OSGeo.MapGuide.MgByteReader GetResourceMetadata(OSGeo.MapGuide.MgResourceIdentifier resource) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_GetResourceMetadata(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override void SetResourceMetadata(OSGeo.MapGuide.MgResourceIdentifier resource,  OSGeo.MapGuide.MgByteReader content) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_SetResourceMetadata(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), OSGeo.MapGuide.MgByteReader.getCPtr(content));
  }

  public override void DeleteResourceData(OSGeo.MapGuide.MgResourceIdentifier resource, string dataName) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_DeleteResourceData(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), dataName);
  }

  public override void RenameResourceData(OSGeo.MapGuide.MgResourceIdentifier resource, string oldDataName, string newDataName, bool overwrite) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_RenameResourceData(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), oldDataName, newDataName, overwrite);
  }

  public override OSGeo.MapGuide.MgByteReader EnumerateResourceData(OSGeo.MapGuide.MgResourceIdentifier resource) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_EnumerateResourceData(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override OSGeo.MapGuide.MgByteReader GetRepositoryContent(OSGeo.MapGuide.MgResourceIdentifier resource) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_GetRepositoryContent(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override OSGeo.MapGuide.MgByteReader GetRepositoryHeader(OSGeo.MapGuide.MgResourceIdentifier resource) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_GetRepositoryHeader(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  public override OSGeo.MapGuide.MgByteReader EnumerateReferences(OSGeo.MapGuide.MgResourceIdentifier resource) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_EnumerateReferences(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// dataName selects which named data item of the resource is read.
  /// </summary>
  public override OSGeo.MapGuide.MgByteReader GetResourceData(OSGeo.MapGuide.MgResourceIdentifier resource, string dataName) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_GetResourceData(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), dataName);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Unlike the overrides above, this method and GetGlobalResourceId are virtual members declared
  /// here; preProcessTags is passed through unchanged.
  /// </summary>
  public virtual OSGeo.MapGuide.MgByteReader GetLatestResourceContent(OSGeo.MapGuide.MgResourceIdentifier resource, string preProcessTags) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_GetLatestResourceContent(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(resource), preProcessTags);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgByteReader)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Returns a new owning identifier wrapper for the native result, or null when the native call
  /// returns zero.
  /// </summary>
  public virtual OSGeo.MapGuide.MgResourceIdentifier GetGlobalResourceId(OSGeo.MapGuide.MgResourceIdentifier globalResourceId) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapResourceService_GetGlobalResourceId(swigCPtr, OSGeo.MapGuide.MgResourceIdentifier.getCPtr(globalResourceId));
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgResourceIdentifier)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }
}

}
