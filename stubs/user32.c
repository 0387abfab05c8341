/* Stands in for Windows' user32.dll: mouse_event (five 32-bit VB Integers) does nothing.
   Built by stubs/install to libuser32.so beside each program's .exe. */
#include <stdint.h>

void mouse_event(int32_t flags, int32_t dx, int32_t dy, int32_t buttons, int32_t extra)
{
    (void)flags; (void)dx; (void)dy; (void)buttons; (void)extra;
}
