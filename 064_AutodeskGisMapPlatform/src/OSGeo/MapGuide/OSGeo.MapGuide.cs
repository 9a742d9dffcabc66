/*
 * Base event-argument type whose Dispose does nothing and whose class id is always 0; the wrappers
 * below override both.
 */
using System;
namespace OSGeo.MapGuide {
public class ManagedEventArgs : System.EventArgs {
  public virtual void Dispose() {
  }
  public virtual int GetClassId() {
    return 0;
  }
  public ManagedEventArgs() : base() {
  }
}
}
