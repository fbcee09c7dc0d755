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
 */
#define _GNU_SOURCE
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
