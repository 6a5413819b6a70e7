/* Stand-in for mpr.dll (Windows networking): WNetGetConnection. */
#include <stdint.h>
#include <errno.h>

#define EXPORT __attribute__((visibility("default")))
#define ERROR_NOT_CONNECTED 2250

/* No drive here is a mapped network drive: "not connected", the remote name left empty. */
static int not_connected(void) { errno = ERROR_NOT_CONNECTED; return ERROR_NOT_CONNECTED; }
EXPORT int WNetGetConnectionA(const char *local, char *remote, int *len)
{ if (remote && len && *len > 0) remote[0] = 0; return not_connected(); }
EXPORT int WNetGetConnection(const char *local, char *remote, int *len)
{ return WNetGetConnectionA(local, remote, len); }
EXPORT int WNetGetConnectionW(const uint16_t *local, uint16_t *remote, int *len)
{ if (remote && len && *len > 0) remote[0] = 0; return not_connected(); }
