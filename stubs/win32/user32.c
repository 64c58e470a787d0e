/*
 * Stand-in for the Windows user32.dll call that ABridge's message pump makes
 * (modAPI.myDoEvents: PeekMessage), so that the wait for the reader's drive runs under
 * Mono on Linux. Not part of the program: the program never copies it into its output;
 * the README's start commands put this folder on LD_LIBRARY_PATH.
 *
 * The program's message queue is Mono's Windows Forms queue: PeekMessage hands the pending
 * messages to it through System.Windows.Forms.Application.DoEvents, called by Mono's
 * embedding API (the symbols come from the running mono), and returns FALSE, since nothing
 * is left for TranslateMessage and DispatchMessage.
 */
#include <mono/metadata/appdomain.h>
#include <mono/metadata/assembly.h>
#include <mono/metadata/class.h>
#include <mono/metadata/object.h>

int PeekMessage(void *msg, void *window, int filter_min, int filter_max, int remove)
{
    static MonoMethod *do_events;
    MonoObject *exception = NULL;

    (void)msg; (void)window; (void)filter_min; (void)filter_max; (void)remove;
    if (do_events == NULL) {
        MonoImage *forms = mono_image_loaded("System.Windows.Forms");
        if (forms == NULL)
            return 0;
        do_events = mono_class_get_method_from_name(
            mono_class_from_name(forms, "System.Windows.Forms", "Application"), "DoEvents", 0);
    }
    mono_runtime_invoke(do_events, NULL, NULL, &exception);
    return 0;
}
