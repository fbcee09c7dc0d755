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
 *  - GlobalAddAtom, GlobalDeleteAtom: the global atom table, kept for this process only.
 *    Mono marshals a CharSet.Auto string on Linux as ANSI, in UTF-8, and looks the entry point
 *    up by its plain name first (then with "A"; never "W"), so GlobalAddAtom takes a UTF-8
 *    char*. GlobalAddAtom returns a string atom in 0xC000..0xFFFF: the same atom for the same
 *    string, compared without case (ASCII letters only; other characters compare exactly),
 *    with a reference count raised by each call. It returns 0 for NULL, "" or a string longer
 *    than 255 bytes, and when the table is full. "#1234" is an ordinary string here, not an
 *    integer atom. GlobalDeleteAtom lowers the count and frees the atom at 0; it returns 0 on
 *    success (also for any atom below 0xC000, an integer atom) and the atom itself when it is
 *    not in the table. Atoms are 16-bit: only the low 16 bits of nAtom are read.
 *  - QueryPerformanceCounter, QueryPerformanceFrequency: the monotonic clock
 *    (CLOCK_MONOTONIC) in nanoseconds, and its ticks per second (1000000000), written as
 *    64-bit values through the pointer; both return TRUE (1), or FALSE (0) when the clock
 *    cannot be read.
 */
#define _GNU_SOURCE
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/syscall.h>
#include <time.h>
#include <unistd.h>

uint32_t GetCurrentThreadId(void)
{
    return (uint32_t)syscall(SYS_gettid);
}

#define ATOM_FIRST 0xC000
#define ATOM_COUNT 0x4000
#define ATOM_MAX_LENGTH 255

static struct { char *name; uint32_t refs; } atoms[ATOM_COUNT];
static pthread_mutex_t atomLock = PTHREAD_MUTEX_INITIALIZER;

intptr_t GlobalAddAtom(const char *lpString)
{
    int i, slot = -1;
    intptr_t atom = 0;
    if (lpString == NULL || lpString[0] == '\0' || strlen(lpString) > ATOM_MAX_LENGTH)
        return 0;
    pthread_mutex_lock(&atomLock);
    for (i = 0; i < ATOM_COUNT; i++) {
        if (atoms[i].name == NULL) {
            if (slot < 0)
                slot = i;
        } else if (strcasecmp(atoms[i].name, lpString) == 0) {
            atoms[i].refs++;
            atom = ATOM_FIRST + i;
            break;
        }
    }
    if (atom == 0 && slot >= 0 && (atoms[slot].name = strdup(lpString)) != NULL) {
        atoms[slot].refs = 1;
        atom = ATOM_FIRST + slot;
    }
    pthread_mutex_unlock(&atomLock);
    return atom;
}

intptr_t GlobalDeleteAtom(intptr_t nAtom)
{
    int i = (int)(nAtom & 0xFFFF) - ATOM_FIRST;
    intptr_t result = nAtom & 0xFFFF;
    if (i < 0)
        return 0;
    pthread_mutex_lock(&atomLock);
    if (atoms[i].name != NULL) {
        if (--atoms[i].refs == 0) {
            free(atoms[i].name);
            atoms[i].name = NULL;
        }
        result = 0;
    }
    pthread_mutex_unlock(&atomLock);
    return result;
}

int32_t QueryPerformanceCounter(int64_t *lpPerformanceCount)
{
    struct timespec now;
    if (clock_gettime(CLOCK_MONOTONIC, &now) != 0)
        return 0;
    *lpPerformanceCount = (int64_t)now.tv_sec * 1000000000 + now.tv_nsec;
    return 1;
}

int32_t QueryPerformanceFrequency(int64_t *lpFrequency)
{
    *lpFrequency = 1000000000;
    return 1;
}
