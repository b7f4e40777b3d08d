/* Stand-in for a libgdiplus whose window Graphics may be made and freed on two threads at once: wraps the two calls
   that do it in one lock and hands them on to libgdiplus. Under libgdiplus 6.1, cairo 1.16 links each window's xlib
   surface into its screen's list with no lock and unlinks it before taking one, so a Graphics freed by the GC's
   finalizer thread while the UI thread makes or frees another breaks that list, and later writes through it land in
   freed memory (seen as "double free or corruption" in GdipDeleteFont). Mono's WinForms leaves one such Graphics to
   the finalizer in every Form constructor and autoscaling (XplatUIX11.GetAutoScaleSize). build-and-test.sh builds
   this into bin/, linked to libgdiplus, and writes bin/config: Mono's config with System.Drawing's "gdiplus" mapped
   here (MONO_CONFIG), so its other calls reach libgdiplus through this library. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <pthread.h>

static pthread_mutex_t window_surfaces = PTHREAD_MUTEX_INITIALIZER;

int GdipCreateFromXDrawable_linux(void *drawable, void *display, void **graphics)
{
    static int (*create)(void *, void *, void **);
    if (!create) create = dlsym(RTLD_NEXT, "GdipCreateFromXDrawable_linux");
    pthread_mutex_lock(&window_surfaces);
    int status = create(drawable, display, graphics);
    pthread_mutex_unlock(&window_surfaces);
    return status;
}

int GdipDeleteGraphics(void *graphics)
{
    static int (*delete)(void *);
    if (!delete) delete = dlsym(RTLD_NEXT, "GdipDeleteGraphics");
    pthread_mutex_lock(&window_surfaces);
    int status = delete(graphics);
    pthread_mutex_unlock(&window_surfaces);
    return status;
}
