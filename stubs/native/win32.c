/*
 * Stand-in for the Windows system libraries user32.dll, ntdll.dll and wininet.dll, which do not exist
 * on Linux. The Core's own P/Invoke wrappers (User32APIUtility, NtDllAPIUtility, WinINetAPIUtility)
 * import the functions below; Mono loads libuser32.so, libntdll.so and libwininet.so from the
 * program's folder for DllImport("user32.dll") etc. There are no real windows here: every function
 * gives the plain answer for "no other window exists, the call succeeded".
 * Built by the Access program's and the test project's builds (target BuildNativeStandIn, Unix only):
 * gcc -shared -fPIC -o libuser32.so win32.c, copied to libntdll.so and libwininet.so.
 */
#include <stdint.h>
#include <string.h>
#include <unistd.h>

typedef void *HWND;
typedef void *HMENU;
typedef intptr_t LRESULT;

/* ---- user32 ---- */
int SetWindowPos(HWND h, HWND after, int x, int y, int cx, int cy, unsigned int flags) { return 1; }
int SetForegroundWindow(HWND h) { return 1; }
int ShowWindow(HWND h, int cmd) { return 1; }
int MoveWindow(HWND h, int x, int y, int w, int hgt, int repaint) { return 1; }
/* Every window belongs to this process: Process.GetProcessById(pid) then finds a live process. */
unsigned int GetWindowThreadProcessId(HWND h, unsigned int *pid) { if (pid) *pid = (unsigned int)getpid(); return (unsigned int)getpid(); }
int IsWindowEnabled(HWND h) { return 1; }
/* No window other than the program's own exists, so no window is ever found. */
HWND FindWindowW(const uint16_t *cls, const uint16_t *title) { return 0; }
LRESULT SendMessageW(HWND h, unsigned int msg, intptr_t wp, intptr_t lp) { return 0; }
HWND GetWindow(HWND h, unsigned int cmd) { return 0; }
HMENU GetSystemMenu(HWND h, int revert) { return 0; }
int RemoveMenu(HMENU m, unsigned int pos, unsigned int flags) { return 1; }
int DrawMenuBar(HWND h) { return 1; }

/* ---- ntdll ---- */
typedef struct {
    uint32_t size, major, minor, build, platform;
    uint16_t csd[128];
} OSVERSIONINFOW;

int RtlGetVersion(OSVERSIONINFOW *info)
{
    info->major = 6;   /* Windows 7 SP1 */
    info->minor = 1;
    info->build = 7601;
    info->platform = 2; /* VER_PLATFORM_WIN32_NT */
    memset(info->csd, 0, sizeof info->csd);
    return 0;           /* STATUS_SUCCESS */
}

/* ---- wininet ---- */
int InternetGetConnectedState(uint32_t *flags, uint32_t reserved)
{
    if (flags) *flags = 0x02; /* INTERNET_CONNECTION_LAN */
    return 1;
}
