/* Stands in for Windows' user32.dll: mouse_event (five VB Longs, 64-bit) does nothing.
   Built by stubs/install to libuser32.so beside each program's .exe. */
#include <stdint.h>

void mouse_event(int64_t flags, int64_t dx, int64_t dy, int64_t buttons, int64_t extra)
{
    (void)flags; (void)dx; (void)dy; (void)buttons; (void)extra;
}
