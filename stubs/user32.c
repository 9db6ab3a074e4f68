/* Stand-in for the user32.dll functions that NativeMethods imports, built into libuser32.so for
 * Mono on Linux, where every DllImport of user32.dll fails. Mono's dialogs are not Win32 windows,
 * so no hook is installed and no window is found: each function answers as Windows does for a
 * hook it could not set or a window handle that names no window. MsgBox then shows its message
 * box where Mono places it. */
#include <stdint.h>

typedef struct { int32_t left, top, right, bottom; } RECT;

intptr_t SetWindowsHookExW(int32_t id, void *proc, intptr_t module, int32_t thread) { return 0; }
int32_t UnhookWindowsHookEx(intptr_t hook) { return 0; }
intptr_t CallNextHookEx(intptr_t hook, int32_t code, intptr_t wparam, intptr_t lparam) { return 0; }

int32_t GetClassNameW(intptr_t wnd, uint16_t *name, int32_t max)
{
    if (name && max > 0) name[0] = 0;
    return 0;
}

int32_t GetWindowTextLengthW(intptr_t wnd) { return 0; }

int32_t GetWindowTextW(intptr_t wnd, uint16_t *text, int32_t max)
{
    if (text && max > 0) text[0] = 0;
    return 0;
}

intptr_t GetDlgItem(intptr_t dlg, int32_t id) { return 0; }

int32_t GetWindowRect(intptr_t wnd, RECT *rect)
{
    if (rect) rect->left = rect->top = rect->right = rect->bottom = 0;
    return 0;
}

intptr_t GetParent(intptr_t wnd) { return 0; }

int32_t SetWindowPos(intptr_t wnd, intptr_t after, int32_t x, int32_t y, int32_t cx, int32_t cy, uint32_t flags) { return 0; }
