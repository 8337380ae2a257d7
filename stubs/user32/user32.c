/* Stand-in for user32.dll under Mono (Linux): not the Windows library.
 * SendMessage hands the message synchronously to the Windows Forms window of that handle
 * (System.Windows.Forms' XplatUI.SendMessage, run on the window's own thread through
 * Control.Invoke, as user32 does) and returns its result; ReleaseCapture does nothing.
 * Mono finds it through a dllmap in SyraVik.exe.config; build.sh builds it. */
#include <stdint.h>
#include <stdio.h>
#include <mono/jit/jit.h>
#include <mono/metadata/appdomain.h>
#include <mono/metadata/class.h>
#include <mono/metadata/image.h>
#include <mono/metadata/object.h>
#include <mono/metadata/reflection.h>
#include <mono/metadata/threads.h>

static MonoClass *msg_class, *dlg_class;
static MonoMethod *from_handle, *invoke, *send, *create_dlg;

static MonoObject *call(MonoMethod *m, void *obj, void **args)
{
    MonoObject *exc = NULL, *res = mono_runtime_invoke(m, obj, args, &exc);
    if (exc) fprintf(stderr, "user32 stand-in: SendMessage: %s\n", mono_string_to_utf8(mono_object_to_string(exc, NULL)));
    return exc ? NULL : res;
}

intptr_t SendMessage(intptr_t hwnd, uint32_t msg, intptr_t wparam, intptr_t lparam)
{
    MonoDomain *domain = mono_domain_get();
    if (!domain) mono_thread_attach(domain = mono_get_root_domain());
    if (!send) {
        MonoImage *swf = mono_image_loaded("System.Windows.Forms");
        if (!swf) return 0; /* no Windows Forms loaded, so no window has this handle */
        MonoClass *control = mono_class_from_name(swf, "System.Windows.Forms", "Control");
        msg_class = mono_class_from_name(swf, "System.Windows.Forms", "Msg");
        dlg_class = mono_class_from_name(swf, "System.Windows.Forms", "XplatUIX11/WndProcDelegate");
        from_handle = mono_class_get_method_from_name(control, "FromHandle", 1);
        invoke = mono_class_get_method_from_name(control, "Invoke", 2);
        create_dlg = mono_class_get_method_from_name(mono_class_from_name(mono_get_corlib(), "System", "Delegate"), "CreateDelegate", 2);
        send = mono_class_get_method_from_name(mono_class_from_name(swf, "System.Windows.Forms", "XplatUI"), "SendMessage", 4);
    }
    void *args[4] = { &hwnd, &msg, &wparam, &lparam };
    MonoObject *ctl = call(from_handle, NULL, args), *res;
    if (!ctl) /* a window that is not a Control: dispatch on this thread */
        res = call(send, NULL, args);
    else {
        void *cargs[2] = { mono_type_get_object(domain, mono_class_get_type(dlg_class)), mono_method_get_object(domain, send, NULL) };
        MonoArray *margs = mono_array_new(domain, mono_get_object_class(), 4);
        mono_array_setref(margs, 0, mono_value_box(domain, mono_get_intptr_class(), &hwnd));
        mono_array_setref(margs, 1, mono_value_box(domain, msg_class, &msg));
        mono_array_setref(margs, 2, mono_value_box(domain, mono_get_intptr_class(), &wparam));
        mono_array_setref(margs, 3, mono_value_box(domain, mono_get_intptr_class(), &lparam));
        void *iargs[2] = { call(create_dlg, NULL, cargs), margs };
        res = call(invoke, ctl, iargs);
    }
    return res ? *(intptr_t *)mono_object_unbox(res) : 0;
}
intptr_t SendMessageA(intptr_t, uint32_t, intptr_t, intptr_t) __attribute__((alias("SendMessage")));
intptr_t SendMessageW(intptr_t, uint32_t, intptr_t, intptr_t) __attribute__((alias("SendMessage")));

int ReleaseCapture(void) { return 1; }
