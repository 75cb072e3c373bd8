/* Stands in for the Windows desktop API (user32.dll), which Mono on Linux lacks: this desktop holds no
   Win32 windows, so enumeration finds none, window queries find no window and listeners are not added. */
#include <stdint.h>

typedef int (*EnumWindowsProc)(void *hWnd, int lParam);

int EnumWindows(EnumWindowsProc enumFunc, int lParam) { return 1; }
void *GetShellWindow(void) { return 0; }
int GetWindowTextLength(void *hWnd) { return 0; }
int GetWindowText(void *hWnd, uint16_t *text, int maxCount) { if (text && maxCount > 0) text[0] = 0; return 0; }
int IsWindowVisible(void *hWnd) { return 0; }
uint32_t GetWindowThreadProcessId(void *hWnd, uint32_t *processId) { if (processId) *processId = 0; return 0; }
int SetForegroundWindow(int hWnd) { return 0; }
int GetWindowRect(void *hWnd, void *rect) { return 0; }
int AddClipboardFormatListener(void *hWnd) { return 0; }
int RemoveClipboardFormatListener(void *hWnd) { return 0; }
