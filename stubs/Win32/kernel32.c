/*
 * Plain stand-in for the Windows DLL kernel32.dll, on a desktop with no other window.
 * Windows is the host program here and is not replaced; only the functions the program
 * reaches here are provided, nothing else of the DLL.
 *
 * Build: gcc -shared -fPIC -O2 -o libkernel32.so kernel32.c
 * Mono resolves DllImport "kernel32" to libkernel32.so next to the exe. "kernel32.dll" and
 * "Kernel32.dll" (any case) are caught by the "i:kernel32.dll" dllmap in /etc/mono/config,
 * which sends every entry point of that name to "__Internal" (the process's global symbols),
 * not only the four memory functions it lists; no file name next to the exe is tried. They
 * reach this library only through a dllmap in Belleno.exe.config
 * (<dllmap dll="i:kernel32.dll" target="libkernel32.so" os="!windows"/>), or once
 * libkernel32.so has been loaded (globally) through "kernel32" before their first call.
 *
 * Semantics:
 *  - GetCurrentThreadId: the Linux thread id of the calling thread (gettid), the same id
 *    GetWindowThreadProcessId in user32.c reports for our own window.
 */
#define _GNU_SOURCE
#include <stdint.h>
#include <sys/syscall.h>
#include <unistd.h>

uint32_t GetCurrentThreadId(void)
{
    return (uint32_t)syscall(SYS_gettid);
}
