/*
 * Stand-in for user32.dll's GetWindowPlacement (Windows only), which the program's AppConfig
 * calls on every form's FormClosed to save the form's normal bounds. Built by Belsara.vbproj
 * with gcc as libuser32.so beside Belsara.exe, where Mono looks for it when the program
 * calls into user32.dll (it tries lib<name>.so for <name>.dll).
 *
 * Loaded into the Mono process, it asks the Windows Forms of that process, through Mono's
 * embedding functions (resolved from the running runtime), for the control of the handle:
 * for a Form it reports Bounds while the form is normal and RestoreBounds while it is
 * maximized or minimized, so the saved rectangle is always the form's own normal bounds.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stddef.h>

typedef struct { int32_t x, y; } POINT32;
typedef struct { int32_t left, top, right, bottom; } RECT32;
typedef struct {
    uint32_t length, flags, showCmd;
    POINT32 ptMinPosition, ptMaxPosition;
    RECT32 rcNormalPosition;
} WINDOWPLACEMENT32;

typedef void *(*image_loaded_fn)(const char *name);
typedef void *(*class_from_name_fn)(void *image, const char *ns, const char *name);
typedef void *(*method_from_name_fn)(void *klass, const char *name, int param_count);
typedef void *(*runtime_invoke_fn)(void *method, void *obj, void **params, void **exc);
typedef void *(*object_unbox_fn)(void *obj);
typedef void *(*object_isinst_fn)(void *obj, void *klass);

#define SW_SHOWNORMAL 1
#define SW_SHOWMINIMIZED 2
#define SW_SHOWMAXIMIZED 3

/* Calls a property getter (no arguments); NULL when it throws. */
static void *get(runtime_invoke_fn invoke, void *method, void *obj)
{
    void *exc = NULL;
    void *ret = invoke(method, obj, NULL, &exc);
    return exc ? NULL : ret;
}

int GetWindowPlacement(void *hWnd, WINDOWPLACEMENT32 *wp)
{
    image_loaded_fn image_loaded = (image_loaded_fn)dlsym(RTLD_DEFAULT, "mono_image_loaded");
    class_from_name_fn class_from_name = (class_from_name_fn)dlsym(RTLD_DEFAULT, "mono_class_from_name");
    method_from_name_fn method_from_name = (method_from_name_fn)dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
    runtime_invoke_fn invoke = (runtime_invoke_fn)dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
    object_unbox_fn unbox = (object_unbox_fn)dlsym(RTLD_DEFAULT, "mono_object_unbox");
    object_isinst_fn isinst = (object_isinst_fn)dlsym(RTLD_DEFAULT, "mono_object_isinst");
    if (!image_loaded || !class_from_name || !method_from_name || !invoke || !unbox || !isinst || !wp)
        return 0;

    void *image = image_loaded("System.Windows.Forms");
    if (!image)
        return 0;
    void *control = class_from_name(image, "System.Windows.Forms", "Control");
    void *form = class_from_name(image, "System.Windows.Forms", "Form");
    if (!control || !form)
        return 0;
    void *from_handle = method_from_name(control, "FromHandle", 1);
    void *get_bounds = method_from_name(control, "get_Bounds", 0);
    void *get_restore = method_from_name(form, "get_RestoreBounds", 0);
    void *get_state = method_from_name(form, "get_WindowState", 0);
    if (!from_handle || !get_bounds || !get_restore || !get_state)
        return 0;

    void *exc = NULL;
    void *args[1] = { &hWnd };
    void *ctl = invoke(from_handle, NULL, args, &exc);
    if (exc || !ctl || !isinst(ctl, form))
        return 0;

    void *state = get(invoke, get_state, ctl);
    if (!state)
        return 0;
    int32_t window_state = *(int32_t *)unbox(state); /* Normal 0, Minimized 1, Maximized 2 */
    void *bounds = get(invoke, window_state == 0 ? get_bounds : get_restore, ctl);
    if (!bounds)
        return 0;
    int32_t *r = (int32_t *)unbox(bounds); /* x, y, width, height */

    wp->flags = 0;
    wp->showCmd = window_state == 2 ? SW_SHOWMAXIMIZED : window_state == 1 ? SW_SHOWMINIMIZED : SW_SHOWNORMAL;
    wp->ptMinPosition.x = wp->ptMinPosition.y = -1;
    wp->ptMaxPosition.x = wp->ptMaxPosition.y = -1;
    wp->rcNormalPosition.left = r[0];
    wp->rcNormalPosition.top = r[1];
    wp->rcNormalPosition.right = r[0] + r[2];
    wp->rcNormalPosition.bottom = r[1] + r[3];
    return 1;
}
