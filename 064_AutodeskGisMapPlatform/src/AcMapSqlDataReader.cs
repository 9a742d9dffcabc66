/*
 * Exposes a native SQL result reader through the MgSqlDataReader interface, forwarding each call
 * with its pointer. Callers advance with ReadNext and read columns either by property name or by
 * index, and every typed getter comes in both forms. Values return in three ways: scalars
 * directly, strings copied out of a native buffer that is then freed, and objects such as dates,
 * byte readers and rasters wrapped by the wrapper factory, which takes ownership. Close only
 * forwards to the native reader, while Dispose frees the native object.
 */
namespace Autodesk.Gis.Map.Platform {

using System;
using System.Runtime.InteropServices;
using OSGeo.MapGuide;

public class AcMapSqlDataReader : MgSqlDataReader {
  private IntPtr swigCPtr;

  /// <summary>
  /// The base gets the pointer converted to MgSqlDataReader; swigCPtr keeps the derived one that
  /// every call here uses.
  /// </summary>
  public AcMapSqlDataReader(IntPtr cPtr, bool cMemoryOwn) : base(MapApiPINVOKE.AcMapSqlDataReaderToMgSqlDataReader(cPtr), cMemoryOwn) {
    swigCPtr = cPtr;
  }

  /// <summary>
  /// Wraps a null pointer without ownership, so Dispose frees nothing.
  /// </summary>
  protected AcMapSqlDataReader() : this(IntPtr.Zero, false) {
  }

  ~AcMapSqlDataReader() {
    Dispose();
  }

  public override void Dispose() {
    // Clearing swigCMemOwn first means a second Dispose, explicit or from the finalizer, skips the
    // delete; the base then releases its own pointer.
    if(swigCPtr != IntPtr.Zero && swigCMemOwn) {
      swigCMemOwn = false;
      MapApiPINVOKE.delete_AcMapSqlDataReader(swigCPtr);
    }
    swigCPtr = IntPtr.Zero;
    GC.SuppressFinalize(this);
    base.Dispose();
  }

  /// <summary>
  /// ReferenceEquals bypasses any overloaded equality operator; a null wrapper yields a null native
  /// pointer.
  /// </summary>
  public static IntPtr getCPtr(AcMapSqlDataReader obj) {
    return ReferenceEquals(obj, null) ? IntPtr.Zero : obj.swigCPtr;
  }

  /// <summary>
  /// Advances the native reader; the name and index getters below act on its current position.
  /// </summary>
  public override bool ReadNext() {
    return MapApiPINVOKE.AcMapSqlDataReader_ReadNext(swigCPtr);
  }

  public override int GetPropertyCount() {
    return MapApiPINVOKE.AcMapSqlDataReader_GetPropertyCount(swigCPtr);
  }

  public override string GetPropertyName(int index) {
    // The native side returns a UTF-16 buffer owned by this method: it is copied into a managed
    // string and then freed with FreeCoTaskMem. A null pointer gives a null string, and freeing a
    // null pointer does nothing.
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetPropertyName(swigCPtr, index);
    string str = Marshal.PtrToStringUni(cPtr);
    Marshal.FreeCoTaskMem(cPtr);
    return str;
  }

  public override int GetPropertyIndex(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetPropertyIndex(swigCPtr, propertyName);
  }

  /// <summary>
  /// Returns the type as an int code; the name and index overloads reach separate native entry
  /// points.
  /// </summary>
  public override int GetPropertyType(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetPropertyType__SWIG_0(swigCPtr, propertyName);
  }

  public override int GetPropertyType(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetPropertyType__SWIG_1(swigCPtr, index);
  }

  public override bool IsNull(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_IsNull__SWIG_0(swigCPtr, propertyName);
  }

  public override bool GetBoolean(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetBoolean__SWIG_0(swigCPtr, propertyName);
  }

  public override byte GetByte(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetByte__SWIG_0(swigCPtr, propertyName);
  }

  public override MgDateTime GetDateTime(string propertyName) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetDateTime__SWIG_0(swigCPtr, propertyName);
    // A null native result gives null; otherwise the wrapper type is chosen from the object's
    // class id, namespace and class name, and disposing that wrapper frees the native object.
    MgDateTime ret = (cPtr == IntPtr.Zero) ? null : (MgDateTime)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override float GetSingle(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetSingle__SWIG_0(swigCPtr, propertyName);
  }

  public override double GetDouble(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetDouble__SWIG_0(swigCPtr, propertyName);
  }

  public override short GetInt16(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetInt16__SWIG_0(swigCPtr, propertyName);
  }

  public override int GetInt32(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetInt32__SWIG_0(swigCPtr, propertyName);
  }

  public override long GetInt64(string propertyName) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetInt64__SWIG_0(swigCPtr, propertyName);
  }

  public override string GetString(string propertyName) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetString__SWIG_0(swigCPtr, propertyName);
    string str = Marshal.PtrToStringUni(cPtr);
    Marshal.FreeCoTaskMem(cPtr);
    return str;
  }

  public override MgByteReader GetBLOB(string propertyName) {
    // BLOB, CLOB and geometry all come back as MgByteReader streams, and each call builds a new
    // owning wrapper.
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetBLOB__SWIG_0(swigCPtr, propertyName);
    MgByteReader ret = (cPtr == IntPtr.Zero) ? null : (MgByteReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override MgByteReader GetCLOB(string propertyName) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetCLOB__SWIG_0(swigCPtr, propertyName);
    MgByteReader ret = (cPtr == IntPtr.Zero) ? null : (MgByteReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override MgByteReader GetGeometry(string propertyName) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetGeometry__SWIG_0(swigCPtr, propertyName);
    MgByteReader ret = (cPtr == IntPtr.Zero) ? null : (MgByteReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override MgRaster GetRaster(string propertyName) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetRaster__SWIG_0(swigCPtr, propertyName);
    MgRaster ret = (cPtr == IntPtr.Zero) ? null : (MgRaster)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  /// <summary>
  /// The index overloads mirror the name overloads above, each through its own native entry point.
  /// </summary>
  public override bool IsNull(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_IsNull__SWIG_1(swigCPtr, index);
  }

  public override bool GetBoolean(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetBoolean__SWIG_1(swigCPtr, index);
  }

  public override byte GetByte(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetByte__SWIG_1(swigCPtr, index);
  }

  public override MgDateTime GetDateTime(int index) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetDateTime__SWIG_1(swigCPtr, index);
    MgDateTime ret = (cPtr == IntPtr.Zero) ? null : (MgDateTime)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override float GetSingle(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetSingle__SWIG_1(swigCPtr, index);
  }

  public override double GetDouble(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetDouble__SWIG_1(swigCPtr, index);
  }

  public override short GetInt16(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetInt16__SWIG_1(swigCPtr, index);
  }

  public override int GetInt32(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetInt32__SWIG_1(swigCPtr, index);
  }

  public override long GetInt64(int index) {
    return MapApiPINVOKE.AcMapSqlDataReader_GetInt64__SWIG_1(swigCPtr, index);
  }

  public override string GetString(int index) {
    // Same copy-then-free handling as the by-name GetString.
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetString__SWIG_1(swigCPtr, index);
    string str = Marshal.PtrToStringUni(cPtr);
    Marshal.FreeCoTaskMem(cPtr);
    return str;
  }

  public override MgByteReader GetBLOB(int index) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetBLOB__SWIG_1(swigCPtr, index);
    MgByteReader ret = (cPtr == IntPtr.Zero) ? null : (MgByteReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override MgByteReader GetCLOB(int index) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetCLOB__SWIG_1(swigCPtr, index);
    MgByteReader ret = (cPtr == IntPtr.Zero) ? null : (MgByteReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override MgByteReader GetGeometry(int index) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetGeometry__SWIG_1(swigCPtr, index);
    MgByteReader ret = (cPtr == IntPtr.Zero) ? null : (MgByteReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  public override MgRaster GetRaster(int index) {
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_GetRaster__SWIG_1(swigCPtr, index);
    MgRaster ret = (cPtr == IntPtr.Zero) ? null : (MgRaster)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

  /// <summary>
  /// Only forwards to the native reader; the native object stays allocated until Dispose.
  /// </summary>
  public override void Close() {
    MapApiPINVOKE.AcMapSqlDataReader_Close(swigCPtr);
  }

  public override MgByteReader ToXml() {
    // Wrapped like the other object getters; null when the native call returns no object.
    IntPtr cPtr = MapApiPINVOKE.AcMapSqlDataReader_ToXml(swigCPtr);
    MgByteReader ret = (cPtr == IntPtr.Zero) ? null : (MgByteReader)MapApiPINVOKE.createObject(MapApiPINVOKE.getClassId(cPtr), MapApiPINVOKE.getNameSpace(cPtr), MapApiPINVOKE.getClassName(cPtr), cPtr, true);
    return ret;
  }

}

}
