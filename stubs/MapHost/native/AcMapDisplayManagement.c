/* Stand-in for the map add-on's display management module (AcMapDisplayManagement.arx): a typed
   forwarder per entry point the jobs reach, each calling the managed implementation that MapHost
   registers (see forwarders.h). The module's decorated export names are mapped to these names by the
   calling part's .dll.config (054). */
#define HOST_ASSEMBLY "MapHost.dll"
#define HOST_NAMESPACE "MapHost.DisplayManagement"
#include "forwarders.h"

#define ENTRIES(RETURNING, VOID) \
  RETURNING(long long, LayerEditableFeaturesCount, (const char* a0), (a0)) \
  VOID(void, SetFeatureVisibility, (const char* a0, void* a1, int a2, int a3), (a0, a1, a2, a3))

FORWARDERS(ENTRIES)
