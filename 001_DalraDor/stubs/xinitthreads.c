/*
 * Not a stand-in for a library of the program: a preload for Mono's Windows Forms on X11. The
 * emulator windows live on the device management thread, and Mono then draws from two threads
 * into one X display. XInitThreads, called before any other Xlib call, makes Xlib safe for that.
 * Built by Stubs.vbproj; used as LD_PRELOAD by the README's commands and .ci/run.
 */
#include <X11/Xlib.h>

__attribute__((constructor)) static void dalrador_xinitthreads(void)
{
    XInitThreads();
}
