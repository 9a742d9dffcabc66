/*
 * Presents a native list of label records as an IList<AcMapLabelInfo>. Every list operation, from
 * Add and Insert to Contains and IndexOf, passes swigCPtr and the item's pointer to MapApiPINVOKE,
 * so matching is done on the native side from that pointer. Reads go through GetItem, which wraps
 * each returned pointer in a new owning object. The nested enumerator and CopyTo both walk indices
 * from 0 up to GetCount.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Gis.Map.Platform.Internal {
using System;
using System.Collections;
using System.Collections.Generic;
using OSGeo.MapGuide;

public class AcMapLabelInfoCollection : OSGeo.MapGuide.MgGuardDisposable, IList<AcMapLabelInfo> {
  private IntPtr swigCPtr;

  public AcMapLabelInfoCollection(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapLabelInfoCollectionToMgGuardDisposable(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  ~AcMapLabelInfoCollection() {
    Dispose();
  }

  public override void Dispose() {
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapLabelInfoCollection(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  public static IntPtr getCPtr(AcMapLabelInfoCollection obj) {
    return (obj == null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Allocates a fresh native collection and owns it. With the (IntPtr, bool) constructor, the
  /// caller chooses ownership instead.
  /// </summary>
  public AcMapLabelInfoCollection() : this(MapApiPINVOKE.new_AcMapLabelInfoCollection(), true) {
  }

  public int GetCount() {
    return MapApiPINVOKE.AcMapLabelInfoCollection_GetCount(swigCPtr);
  }

  public AcMapLabelInfo GetItem(int index) {
    IntPtr tmp = MapApiPINVOKE.AcMapLabelInfoCollection_GetItem(swigCPtr, index);
    // Zero gives null. Otherwise each call builds a new owning wrapper, so two reads of the same
    // index return distinct managed objects.
    return (tmp == IntPtr.Zero) ? null : (AcMapLabelInfo)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(tmp), MapApiPINVOKE.getNameSpace(tmp), MapApiPINVOKE.getClassName(tmp), tmp, true);
  }

  public void SetItem(int index, AcMapLabelInfo value) {
    // A null value is passed in as IntPtr.Zero through getCPtr.
    MapApiPINVOKE.AcMapLabelInfoCollection_SetItem(swigCPtr, index, AcMapLabelInfo.getCPtr(value));
  }

  public void Add(AcMapLabelInfo value) {
    MapApiPINVOKE.AcMapLabelInfoCollection_Add(swigCPtr, AcMapLabelInfo.getCPtr(value));
  }

  public void Insert(int index, AcMapLabelInfo value) {
    MapApiPINVOKE.AcMapLabelInfoCollection_Insert(swigCPtr, index, AcMapLabelInfo.getCPtr(value));
  }

  public void Clear() {
    MapApiPINVOKE.AcMapLabelInfoCollection_Clear(swigCPtr);
  }

  public bool Remove(AcMapLabelInfo value) {
    return MapApiPINVOKE.AcMapLabelInfoCollection_Remove(swigCPtr, AcMapLabelInfo.getCPtr(value));
  }

  public void RemoveAt(int index) {
    MapApiPINVOKE.AcMapLabelInfoCollection_RemoveAt(swigCPtr, index);
  }

  public bool Contains(AcMapLabelInfo value) {
    return MapApiPINVOKE.AcMapLabelInfoCollection_Contains(swigCPtr, AcMapLabelInfo.getCPtr(value));
  }

  public int IndexOf(AcMapLabelInfo value) {
    return MapApiPINVOKE.AcMapLabelInfoCollection_IndexOf(swigCPtr, AcMapLabelInfo.getCPtr(value));
  }

  public IEnumerator<AcMapLabelInfo> GetEnumerator() {
    return new AcMapLabelInfoCollectionEnumerator(this);
  }

  IEnumerator IEnumerable.GetEnumerator() {
    return new AcMapLabelInfoCollectionEnumerator(this);
  }

  public int Count {
    get {
      return GetCount();
    }
  }

  /// <summary>
  /// Always false, since Add, Insert and the removal methods are all available.
  /// </summary>
  public bool IsReadOnly {
    get {
      return false;
    }
  }

  public void CopyTo(AcMapLabelInfo[] array, int arrayIndex) {
    // GetCount is re-read on each pass, and the only bounds check is the array's own. The array
    // therefore needs at least arrayIndex + Count slots. With 3 items and arrayIndex 2 the loop
    // writes slots 2, 3 and 4, and an array shorter than 5 throws IndexOutOfRangeException.
    for (int i = 0; i < this.GetCount(); i++) {
      array[arrayIndex+i] = this.GetItem(i);
    }
  }

  public AcMapLabelInfo this[int index]  {
    get {
      return GetItem(index);
    }
    set {
      SetItem(index, value);
    }
  }

  public class AcMapLabelInfoCollectionEnumerator : IEnumerator<AcMapLabelInfo>, IDisposable, IEnumerator {
    private AcMapLabelInfoCollection m_coll;
    /// <summary>
    /// m_pos is the index of Current, and -1 means before the first element.
    /// </summary>
    private int m_pos;

    public AcMapLabelInfoCollectionEnumerator(AcMapLabelInfoCollection coll) {
      m_coll = coll;
      m_pos = -1;
    }

    public AcMapLabelInfo Current {
      get {
        // Before the first MoveNext, Current returns null instead of throwing.
        if (m_pos < 0) {
          return null;
        }
        return m_coll.GetItem(m_pos);
      }
    }

    object IEnumerator.Current {
      get {
        if (m_pos < 0) {
          return null;
        }
        return m_coll.GetItem(m_pos);
      }
    }

    public bool MoveNext() {
      bool result = false;
      // The test uses the live count each time. With 0 items, -1 < -1 fails at once. With 2 items,
      // m_pos advances to 0 and then 1, after which MoveNext returns false and leaves m_pos at 1.
      if (m_pos < m_coll.GetCount()-1) {
        m_pos++;
        result = true;
      }
      return result;
    }

    public void Reset() {
      m_pos = -1;
    }

    /// <summary>
    /// Drops only this enumerator's reference; the collection itself is not disposed.
    /// </summary>
    public void Dispose() {
      m_coll = null;
    }
  }

}
}
