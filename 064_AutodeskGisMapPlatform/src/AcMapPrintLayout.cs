/*
 * Wraps a native print layout and exposes four element events, raised through the On methods: one
 * before and one after an element is added, and one before and one after an element is removed. A
 * wrapper that owns its native object registers itself by pointer when it is built, and Dispose
 * unregisters it before deleting the native layout. It declares no finalizer of its own, so this
 * class releases the native layout only in Dispose.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;
using System.Runtime.CompilerServices;

public class AcMapPrintLayout : OSGeo.MapGuide.MgPrintLayoutBase {
  private IntPtr swigCPtr;

  public AcMapPrintLayout(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapPrintLayoutToMgPrintLayoutBase(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
    // Register the wrapper object so that pInvoke can find it from the pointer value
    if (cPtr != IntPtr.Zero)
    {
        // Only register the wrapper if the object is destroyed by this
        // wrapper class because we want to keep the wrapper registered to
        // the pointer until the wrapper is destroyed.
        if (cMemoryOwn)
        {
            OSGeo.MapGuide.MapApiPINVOKE.RegisterWrapper(cPtr, this);
        }
    }
  }

  protected AcMapPrintLayout() : this(IntPtr.Zero, false) {
  }

  /// <summary>
  /// Clearing swigCMemOwn before the delete makes a repeated call skip deletion. Unregistering
  /// first removes the pointer-to-wrapper mapping while the native object still exists.
  /// </summary>
  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.UnregisterWrapper(swigCPtr, this);
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapPrintLayout(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapPrintLayout obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public event PrintLayoutElementToBeAddedHandler PrintLayoutElementToBeAdded {
    // Synchronized makes each add and remove lock on this instance, so concurrent subscribers do
    // not overwrite each other's delegate updates.
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_elementToBeAdded += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_elementToBeAdded -= value;
    }
  }

  /// <summary>
  /// Invokes the handlers with this layout as sender and does nothing when there are no
  /// subscribers. The other three On methods behave the same way for their own events.
  /// </summary>
  public void OnPrintLayoutElementToBeAdded(AcMapPrintLayoutElementEventArgs args) {
    if (m_elementToBeAdded != null) m_elementToBeAdded(this, args);
  }
  private PrintLayoutElementToBeAddedHandler m_elementToBeAdded;

  public event PrintLayoutElementToBeRemovedHandler PrintLayoutElementToBeRemoved {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_elementToBeRemoved += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_elementToBeRemoved -= value;
    }
  }

  public void OnPrintLayoutElementToBeRemoved(AcMapPrintLayoutElementEventArgs args) {
    if (m_elementToBeRemoved != null) m_elementToBeRemoved(this, args);
  }
  private PrintLayoutElementToBeRemovedHandler m_elementToBeRemoved;

  public event PrintLayoutElementAddedHandler PrintLayoutElementAdded {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_elementAdded += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_elementAdded -= value;
    }
  }

  public void OnPrintLayoutElementAdded(AcMapPrintLayoutElementEventArgs args) {
    if (m_elementAdded != null) m_elementAdded(this, args);
  }
  private PrintLayoutElementAddedHandler m_elementAdded;

  public event PrintLayoutElementRemovedHandler PrintLayoutElementRemoved {
    [MethodImpl(MethodImplOptions.Synchronized)]
    add {
      m_elementRemoved += value;
    }
    [MethodImpl(MethodImplOptions.Synchronized)]
    remove {
      m_elementRemoved -= value;
    }
  }

  public void OnPrintLayoutElementRemoved(AcMapPrintLayoutElementEventArgs args) {
    if (m_elementRemoved != null) m_elementRemoved(this, args);
  }
  private PrintLayoutElementRemovedHandler m_elementRemoved;

}
}
