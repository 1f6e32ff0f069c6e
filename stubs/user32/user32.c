/* Stand-in for the two calls that RalleNia's M_Common.ActivateWindow makes into Windows' user32.dll,
   built as libuser32.so, which Mono loads for "user32.dll". There is no Windows window manager
   here: FindWindow finds no window and SetForegroundWindow brings none forward. */
#include <stddef.h>

void *FindWindow(const char *class_name, const char *window_name) { return NULL; }

int SetForegroundWindow(void *window) { return 0; }
