/* Stand-in for the Windows user32 calls that the parts declare (SetParent, SetForegroundWindow,
 * GetWindowRect, SetWindowPos, IsDialogMessage). Mono's dllmap (RalvaTia.dll.config,
 * VESTSelect985.dll.config) sends "user32" here. There is no Windows window manager: a dialog
 * stays a top-level window beside the host stand-in's window, and no rectangle is known. */
#include <string.h>

typedef struct { int left, top, right, bottom; } RECT;

int SetParent(int child, int newParent) { (void)child; (void)newParent; return 0; }
int SetForegroundWindow(int hwnd) { (void)hwnd; return 1; }
int GetWindowRect(int hwnd, RECT *rect) { (void)hwnd; if (rect) memset(rect, 0, sizeof *rect); return 0; }
int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags)
{ (void)hwnd; (void)after; (void)x; (void)y; (void)cx; (void)cy; (void)flags; return 0; }
int IsDialogMessage(void *dlg, void *msg) { (void)dlg; (void)msg; return 0; }
