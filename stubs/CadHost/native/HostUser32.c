/* Stand-in for the native module user32.dll: a typed forwarder per entry point the jobs reach,
   each calling the managed implementation that CadHost.exe registers (see forwarders.h). Generated from
   the C# DllImport declarations. */
#define HOST_ASSEMBLY "CadHost.exe"
#define HOST_NAMESPACE "CadHost"
#include "forwarders.h"

#define ENTRIES(RETURNING, VOID) \
  RETURNING(int, GetKeyNameText, (void* a0, void* a1, int a2), (a0, a1, a2)) \
  RETURNING(short, GetKeyState, (int a0), (a0)) \
  RETURNING(unsigned int, MapVirtualKey, (unsigned int a0, unsigned int a1), (a0, a1)) \
  RETURNING(int, PeekMessage, (void* a0, void* a1, unsigned int a2, unsigned int a3, unsigned int a4), (a0, a1, a2, a3, a4)) \
  RETURNING(void*, SendMessage, (void* a0, unsigned int a1, void* a2, void* a3), (a0, a1, a2, a3)) \
  RETURNING(int, SetWindowText, (void* a0, void* a1), (a0, a1))

FORWARDERS(ENTRIES)
