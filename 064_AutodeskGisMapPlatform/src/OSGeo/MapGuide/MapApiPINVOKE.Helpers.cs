namespace OSGeo.MapGuide {
using System;
using System.Runtime.InteropServices;

internal partial class MapApiPINVOKE {
  /// <summary>
  /// Made with the other helpers when the bridge loads. The native module exports no string or
  /// standard-exception callback registration (only SWIGRegisterCustomExceptionCallbacks_MapApi), so
  /// strings come back as pointers the wrappers read with Marshal, and these helpers hold nothing.
  /// </summary>
  private class SWIGStringHelper {
  }

  private class SWIGStandardExceptionHelper {
  }

  /// <summary>AcMapPrintLayout's Dispose deletes its native object through this entry, which the
  /// declarations of MapApiPINVOKE.cs lack; named as the other delete_ entries are.</summary>
  [DllImport("AcMapApiStubs", EntryPoint="CSharp_delete_AcMapPrintLayout")]
  public static extern void delete_AcMapPrintLayout(IntPtr jarg1);
}

}
