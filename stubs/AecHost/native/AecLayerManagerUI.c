/* Stand-in for the native module AecLayerManagerUI.arx: a typed forwarder per entry point the jobs reach,
   each calling the managed implementation that AecHost.dll registers (see forwarders.h). Generated from
   the C# DllImport declarations. */
#define HOST_ASSEMBLY "AecHost.dll"
#define HOST_NAMESPACE "AecHost"
#include "forwarders.h"

#define ENTRIES(RETURNING, VOID) \
  RETURNING(void*, SetEditorCallback, (void* a0), (a0)) \
  RETURNING(void*, getLayerDecription, (void* a0), (a0)) \
  RETURNING(void*, getLayerStandardName, (int a0), (a0)) \
  RETURNING(int, getNumberOfLayerStandards, (void), ()) \
  RETURNING(void*, getStandardNameOfLayer, (void* a0), (a0)) \
  RETURNING(int, isLayerNameStandard, (void* a0, void* a1), (a0, a1)) \
  VOID(void, layerCreateDlg, (void), ()) \
  VOID(void, layerKeyOverridesDlg, (void), ()) \
  VOID(void, layerKeyStyleDlg, (void), ()) \
  VOID(void, loadFilterTreeDlg, (void), ()) \
  RETURNING(void*, newStdLayerFilterProperties, (void), ()) \
  VOID(void, saveFilterTreeDlg, (void), ()) \
  VOID(void, setLayerStandardName, (void* a0, void* a1), (a0, a1)) \
  VOID(void, standardLayerSelectDlg, (void), ()) \
  RETURNING(void*, stdLayerFilterProperties, (void* a0), (a0))

FORWARDERS(ENTRIES)
