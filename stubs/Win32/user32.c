/*
 * Plain stand-in for the Windows DLL user32.dll, on a desktop with no other window.
 * Windows is the host program here and is not replaced; only the functions the program
 * reaches here are provided, nothing else of the DLL.
 *
 * Build: gcc -shared -fPIC -O2 -o libuser32.so user32.c
 * Mono resolves DllImport "user32" and "user32.dll" to libuser32.so next to the exe.
 *
 * Types as Mono marshals them on Linux x86_64: HWND -> intptr_t, DWORD -> uint32_t,
 * BOOL -> int32_t (nonzero is TRUE). WINAPI (stdcall) has no meaning on x86_64.
 *
 * Semantics:
 *  - GetForegroundWindow: 0, there is no foreground window.
 *  - SetForegroundWindow, BringWindowToTop: TRUE for a non-zero hWnd, else FALSE.
 *  - GetWindowThreadProcessId: for hWnd 0, 0 (and *lpdwProcessId = 0); for a non-zero
 *    hWnd the window is taken to be our own: the calling thread's id (the Linux thread id,
 *    as GetCurrentThreadId in kernel32.c gives) and *lpdwProcessId = getpid().
 *    lpdwProcessId may be NULL; only 4 bytes are written to it.
 *  - AttachThreadInput: TRUE when both thread ids are non-zero, else FALSE.
 *  - RegisterHotKey, UnregisterHotKey: a table of the hot keys registered in this process
 *    (up to MAX_HOTKEYS). No key ever arrives: no WM_HOTKEY is sent. RegisterHotKey records
 *    (hWnd, id, fsModifiers, vk) and returns TRUE; it returns FALSE, recording nothing, when
 *    (hWnd, id) is already registered, or when the same key (vk with the same MOD_ALT,
 *    MOD_CONTROL, MOD_SHIFT, MOD_WIN; MOD_NOREPEAT ignored) is already registered under any
 *    (hWnd, id), as Windows refuses a key another hot key holds. hWnd 0 is one more handle.
 *    UnregisterHotKey removes (hWnd, id): TRUE if it was there, else FALSE.
 *  - SetWindowsHookEx: a new non-zero handle for a non-NULL hook procedure (0 for NULL); the
 *    procedure is never called, as no input arrives. UnhookWindowsHookEx: TRUE for a non-zero
 *    handle. CallNextHookEx: 0 (there is no other hook).
 *  - EnumWindows: TRUE without calling back: there is no other window.
 */
#define _GNU_SOURCE
#include <pthread.h>
#include <stdint.h>
#include <sys/syscall.h>
#include <sys/types.h>
#include <unistd.h>

int32_t GetForegroundWindow(void)
{
    return 0;
}

int32_t SetForegroundWindow(intptr_t hWnd)
{
    return hWnd != 0;
}

uint32_t GetWindowThreadProcessId(intptr_t hWnd, uint32_t *lpdwProcessId)
{
    if (hWnd == 0) {
        if (lpdwProcessId)
            *lpdwProcessId = 0;
        return 0;
    }
    if (lpdwProcessId)
        *lpdwProcessId = (uint32_t)getpid();
    return (uint32_t)syscall(SYS_gettid);
}

int32_t AttachThreadInput(uint32_t idAttach, uint32_t idAttachTo, int32_t fAttach)
{
    (void)fAttach;
    return idAttach != 0 && idAttachTo != 0;
}

int32_t BringWindowToTop(intptr_t hWnd)
{
    return hWnd != 0;
}

#define MAX_HOTKEYS 256
#define MOD_NOREPEAT 0x4000

static struct { intptr_t hWnd; int32_t id, mods, vk; } hotkeys[MAX_HOTKEYS];
static int hotkeyCount;
static pthread_mutex_t hotkeyLock = PTHREAD_MUTEX_INITIALIZER;

int32_t RegisterHotKey(intptr_t hWnd, int32_t id, int32_t fsModifiers, int32_t vk)
{
    int i, ok;
    fsModifiers &= ~MOD_NOREPEAT;
    pthread_mutex_lock(&hotkeyLock);
    ok = hotkeyCount < MAX_HOTKEYS;
    for (i = 0; ok && i < hotkeyCount; i++) {
        if (hotkeys[i].hWnd == hWnd && hotkeys[i].id == id)
            ok = 0;
        if (hotkeys[i].mods == fsModifiers && hotkeys[i].vk == vk)
            ok = 0;
    }
    if (ok) {
        hotkeys[hotkeyCount].hWnd = hWnd;
        hotkeys[hotkeyCount].id = id;
        hotkeys[hotkeyCount].mods = fsModifiers;
        hotkeys[hotkeyCount].vk = vk;
        hotkeyCount++;
    }
    pthread_mutex_unlock(&hotkeyLock);
    return ok;
}

int32_t UnregisterHotKey(intptr_t hWnd, int32_t id)
{
    int i, found = 0;
    pthread_mutex_lock(&hotkeyLock);
    for (i = 0; i < hotkeyCount; i++) {
        if (hotkeys[i].hWnd == hWnd && hotkeys[i].id == id) {
            hotkeys[i] = hotkeys[--hotkeyCount];
            found = 1;
            break;
        }
    }
    pthread_mutex_unlock(&hotkeyLock);
    return found;
}

static intptr_t lastHook;

intptr_t SetWindowsHookEx(int32_t idHook, void *lpfn, intptr_t hmod, uint32_t dwThreadId)
{
    (void)idHook; (void)hmod; (void)dwThreadId;
    if (!lpfn)
        return 0;
    return __sync_add_and_fetch(&lastHook, 1);
}

int32_t UnhookWindowsHookEx(intptr_t hhk)
{
    return hhk != 0;
}

int32_t CallNextHookEx(intptr_t hhk, int32_t nCode, int32_t wParam, intptr_t lParam)
{
    (void)hhk; (void)nCode; (void)wParam; (void)lParam;
    return 0;
}

int32_t EnumWindows(void *lpEnumFunc, intptr_t lParam)
{
    (void)lpEnumFunc; (void)lParam;
    return 1;
}
