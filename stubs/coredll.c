/* Stand-in for the phone's coredll.dll (Windows CE): the calls that Rotate and RotateScreen
   reach. Each device effect is one line on standard output, or appended to the file named by
   DEVICE_REPORT. The Declares carry no Unicode modifier, so strings arrive as 8-bit char*. */
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define INVALID_HANDLE_VALUE (-1)
#define FIRST_HANDLE 0x100

/* The camera light devices. LIGHT_DEVICES, where set, lists the ones present, so that
   "CAM1:" alone runs candle.led's fallback. */
static const char *lights[] = {"CIF1:", "CAM1:"};

static void report(const char *format, ...)
{
    const char *name = getenv("DEVICE_REPORT");
    FILE *out = name && *name ? fopen(name, "a") : stdout;
    va_list args;
    if (!out)
        return;
    va_start(args, format);
    vfprintf(out, format, args);
    va_end(args);
    fputc('\n', out);
    if (out == stdout)
        fflush(out);
    else
        fclose(out);
}

int GetUserDefaultLangID(void)
{
    const char *lang = getenv("LANG");
    return lang && strncmp(lang, "de", 2) == 0 ? 0x0407 : 0x0409;
}

int CreateFileW(const char *name, int access, int share, int security, int disposition, int flags, int template_file)
{
    const char *present = getenv("LIGHT_DEVICES");
    for (int i = 0; i < 2; i++)
        if (strcmp(name, lights[i]) == 0 && (!present || strstr(present, lights[i])))
            return FIRST_HANDLE + i;
    return INVALID_HANDLE_VALUE;
}

int DeviceIoControl(int device, int code, int *in, int in_size, int *out, int out_size, int *returned, int overlapped)
{
    int i = device - FIRST_HANDLE;
    if (i < 0 || i > 1)
        return 0;
    report("camera light %s code %d value %d", lights[i], code, *in);
    return 1;
}

int CloseHandle(int handle)
{
    return handle >= FIRST_HANDLE && handle <= FIRST_HANDLE + 1;
}

void keybd_event(unsigned char key, unsigned char scan, int flags, int extra)
{
    report("key 0x%02X %s", key, flags & 2 ? "up" : "down");
}

int CreateProcessW(const char *program, const char *arguments, int process_attributes, int thread_attributes,
                   int inherit_handles, int creation_flags, int environment, int directory, int startup_info,
                   int process_information)
{
    if (arguments && *arguments)
        report("process start %s %s", program, arguments);
    else
        report("process start %s", program);
    return 1;
}
