/* Stand-in for Windows' thread-safe window drawing, for the converter run under Mono on Linux.
 * The converter's workers update controls from their own threads (CheckForIllegalCrossThreadCalls
 * is off), which Windows tolerates; Mono's WinForms draws through Xlib, which is only safe from
 * several threads once XInitThreads has been called, before any other Xlib call. Preloaded, this
 * library makes that call when a mono process starts (other processes are left alone).
 * Build: gcc -shared -fPIC -O2 -o xthreads.so xthreads.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <string.h>

__attribute__((constructor)) static void init_threads(void)
{
    void *x11;
    int (*init)(void);
    if (strncmp(program_invocation_short_name, "mono", 4)) return;
    if (!(x11 = dlopen("libX11.so.6", RTLD_NOW | RTLD_GLOBAL))) return;
    if ((init = (int (*)(void))dlsym(x11, "XInitThreads"))) init();
}
