/*
 * Exposes a native list of maps as a .NET IList of MgMapBase, and every call is forwarded to the
 * native object through swigCPtr. Each read builds a new owning wrapper from the native pointer's
 * runtime class, so two reads of the same index give distinct managed objects. The nested
 * enumerator walks indexes using only GetCount and GetItem on the collection, and CopyTo and the
 * indexer are built on the same calls.
 */
using System;

namespace Autodesk.Gis.Map.Platform {
using System;
using System.Collections.Generic;
using System.Collections;

public class AcMapMapCollection : OSGeo.MapGuide.MgGuardDisposable, IList<OSGeo.MapGuide.MgMapBase>, ICollection<OSGeo.MapGuide.MgMapBase>, IEnumerable<OSGeo.MapGuide.MgMapBase>, IEnumerable {
  private IntPtr swigCPtr;

  public AcMapMapCollection(IntPtr cPtr, bool cMemoryOwn) : base(OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollectionToMgGuardDisposable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  protected AcMapMapCollection() : this(IntPtr.Zero, false) {
  }

  ~AcMapMapCollection() {
    Dispose();
  }

  public override void Dispose() {
    if (swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      OSGeo.MapGuide.MapApiPINVOKE.delete_AcMapMapCollection(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapMapCollection obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  public int GetCount() {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_GetCount(swigCPtr);
  }

  /// <summary>
  /// A zero pointer from the native call gives null; otherwise createObject picks the wrapper type
  /// from the pointer's class id, namespace and class name, and the true flag makes the new wrapper
  /// own that reference.
  /// </summary>
  public OSGeo.MapGuide.MgMapBase GetItem(int index) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_GetItem__SWIG_0(swigCPtr, index);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgMapBase)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// The lookup by name builds its result the same way, and a zero pointer again yields null.
  /// </summary>
  public OSGeo.MapGuide.MgMapBase GetItem(string name) {
    IntPtr cPtr = OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_GetItem__SWIG_1(swigCPtr, name);
    return (cPtr == IntPtr.Zero) ? null : (OSGeo.MapGuide.MgMapBase)OSGeo.MapGuide.MapApiPINVOKE.createObject(OSGeo.MapGuide.MapApiPINVOKE.getClassId(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getNameSpace(cPtr), OSGeo.MapGuide.MapApiPINVOKE.getClassName(cPtr), cPtr, true);
  }

  /// <summary>
  /// Passes the native pointer of value, and getCPtr turns a null value into a zero pointer.
  /// </summary>
  public void SetItem(int index, OSGeo.MapGuide.MgMapBase value) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_SetItem(swigCPtr, index, OSGeo.MapGuide.MgMapBase.getCPtr(value));
  }

  public void Add(OSGeo.MapGuide.MgMapBase value) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_Add(swigCPtr, OSGeo.MapGuide.MgMapBase.getCPtr(value));
  }

  public void Insert(int index, OSGeo.MapGuide.MgMapBase value) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_Insert(swigCPtr, index, OSGeo.MapGuide.MgMapBase.getCPtr(value));
  }

  public void Clear() {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_Clear(swigCPtr);
  }

  public bool Remove(OSGeo.MapGuide.MgMapBase value) {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_Remove(swigCPtr, OSGeo.MapGuide.MgMapBase.getCPtr(value));
  }

  public void RemoveAt(int index) {
    OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_RemoveAt(swigCPtr, index);
  }

  public bool Contains(string name) {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_Contains__SWIG_0(swigCPtr, name);
  }

  public bool Contains(OSGeo.MapGuide.MgMapBase value) {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_Contains__SWIG_1(swigCPtr, OSGeo.MapGuide.MgMapBase.getCPtr(value));
  }

  public int IndexOf(string name) {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_IndexOf__SWIG_0(swigCPtr, name);
  }

  public int IndexOf(OSGeo.MapGuide.MgMapBase value) {
    return OSGeo.MapGuide.MapApiPINVOKE.AcMapMapCollection_IndexOf__SWIG_1(swigCPtr, OSGeo.MapGuide.MgMapBase.getCPtr(value));
  }

  public IEnumerator<OSGeo.MapGuide.MgMapBase> GetEnumerator() {
    return new AcMapMapCollectionEnumerator(this);
  }

  IEnumerator IEnumerable.GetEnumerator() {
    return new AcMapMapCollectionEnumerator(this);
  }

  public class AcMapMapCollectionEnumerator : IEnumerator<OSGeo.MapGuide.MgMapBase> {
    public AcMapMapCollectionEnumerator(AcMapMapCollection coll) {
      m_coll = coll;
      // Starts before the first item, so Current returns null until MoveNext succeeds.
      m_pos = -1;
    }

    public OSGeo.MapGuide.MgMapBase Current {
      get {
        if (m_pos < 0) return null;
        return m_coll.GetItem(m_pos);
      }
    }

  // Type-unsafe IEnumerator.Current
    object IEnumerator.Current {
      get {
        if (m_pos < 0) return null;
        return m_coll.GetItem(m_pos);
      }
    }

    /// <summary>
    /// Count is read again on each call, so items added or removed during a walk change where it
    /// stops. With 3 items, m_pos goes 0, 1, 2, and the fourth call returns false because 2 is not
    /// below 2. With no items, -1 is not below -1, so the first call returns false.
    /// </summary>
    public bool MoveNext() {
      bool ret = false;
      if (m_pos < m_coll.GetCount() - 1) {
        m_pos++;
        ret = true;
      }
      return ret;
    }

    public void Reset() {
      m_pos = -1;
    }

    // IDisposable
    public void Dispose() {
      // Only drops the collection reference, so the enumerator cannot be used after this call.
      m_coll = null;
    }
    private AcMapMapCollection m_coll;
    private int m_pos;
  }

  public int Count {
    get {
      return GetCount();
    }
  }

  /// <summary>
  /// Always false, so callers may change the list through Add, Insert, Remove and the indexer
  /// setter.
  /// </summary>
  public bool IsReadOnly { 
    get {
      return false;
    }
  }

  /// <summary>
  /// Performs no bounds checks of its own. The array needs room for Count items starting at
  /// arrayIndex: 3 items at index 2 fill slots 2 to 4, so the length must be at least 5, otherwise
  /// the array write throws.
  /// </summary>
  public void CopyTo(OSGeo.MapGuide.MgMapBase[] array, int arrayIndex) {
    for (int i = 0; i < GetCount(); i++) {
      array[arrayIndex + i] = GetItem(i);
    }
  }

  public OSGeo.MapGuide.MgMapBase this[int index] {
    get {
      return GetItem(index);
    }
    set {
      SetItem(index, value);
    }
  }

}
}
