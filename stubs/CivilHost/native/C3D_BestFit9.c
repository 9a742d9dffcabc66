/* Stand-in for the native module C3D_BestFit9.arx: a typed forwarder per entry point the jobs reach,
   each calling the managed implementation that CivilHost.dll registers (see forwarders.h). Generated from
   the C# DllImport declarations. */
#define HOST_ASSEMBLY "CivilHost.dll"
#define HOST_NAMESPACE "CivilHost"
#include "forwarders.h"

#define ENTRIES(RETURNING, VOID) \
  RETURNING(int, bestfitalignment_dotNET, (void* a0), (a0)) \
  RETURNING(int, bestfitprofile_dotNET, (void* a0), (a0))

FORWARDERS(ENTRIES)
