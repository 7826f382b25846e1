/* Stand-in for the two Windows DLL entry points that the add-in calls, which don't exist off Windows:
   ole32's CoRegisterMessageFilter and user32's SystemParametersInfo. The add-in's build compiles it
   as libole32.so and libuser32.so beside RemoteShowControl.dll, where Mono looks for ole32.dll and
   user32.dll. */
#include <stdio.h>

#define SPI_SETDESKWALLPAPER 20

/* The start of every COM interface: the IUnknown slots. */
typedef struct unknown {
    struct {
        long (*QueryInterface)(struct unknown *self, const void *iid, void **object);
        unsigned long (*AddRef)(struct unknown *self);
        unsigned long (*Release)(struct unknown *self);
    } *slots;
} unknown;

static unknown *message_filter;
static char wallpaper[4096];

/* Keeps the filter it is given (holding a reference) and hands back the one it had. */
long CoRegisterMessageFilter(unknown *new_filter, unknown **old_filter)
{
    if (new_filter) new_filter->slots->AddRef(new_filter);
    if (old_filter) *old_filter = message_filter;
    else if (message_filter) message_filter->slots->Release(message_filter);
    message_filter = new_filter;
    return 0;
}

/* Only SPI_SETDESKWALLPAPER, and only with a file that can be read. */
int SystemParametersInfo(unsigned action, unsigned param, const char *value, unsigned flags)
{
    FILE *file;
    if (action != SPI_SETDESKWALLPAPER || !value || !(file = fopen(value, "rb"))) return 0;
    fclose(file);
    snprintf(wallpaper, sizeof wallpaper, "%s", value);
    return 1;
}
