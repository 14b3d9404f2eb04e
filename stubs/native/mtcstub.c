/*
 * Stand-in for the Windows DLLs that the plug-in calls, mapped here by
 * BelvinixBvetsMtcInterface.dll.config:
 * - KERNEL32's profile functions, which do the real work on INI files;
 * - KERNEL32's ReadFile and the controller's USB driver uusbd.dll. The controller is a device,
 *   so it is stood in for by the file named in MTC_DEVICE, which holds the 8-byte reports it
 *   would send; MTC_DEVICE_ID ("vvvv:pppp" in hex) gives its vendor and product ids.
 */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define INVALID_HANDLE_VALUE ((void *)-1)

static FILE *open_ini(const char *name, const char *mode)
{
    char *path = strdup(name), *c;
    for (c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    FILE *f = fopen(path, mode);
    free(path);
    return f;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s))
        s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1]))
        *--e = 0;
    return s;
}

/* Reads one line: a section header sets *in_section; a "key=value" line of that section whose
 * key is the one asked for returns its value. */
static char *match_line(char *line, const char *section, const char *key, int *in_section)
{
    char *s = trim(line), *e;
    if (*s == '[') {
        if ((e = strchr(s, ']')))
            *e = 0;
        *in_section = !strcasecmp(trim(s + 1), section);
    } else if (*in_section && (e = strchr(s, '='))) {
        *e = 0;
        if (!strcasecmp(trim(s), key))
            return trim(e + 1);
    }
    return NULL;
}

static int lookup(const char *file, const char *section, const char *key, char *out, size_t size)
{
    char line[1024], *value = NULL;
    int in_section = 0;
    FILE *f = open_ini(file, "r");
    if (!f)
        return 0;
    while (!value && fgets(line, sizeof line, f))
        value = match_line(line, section, key, &in_section);
    if (value)
        snprintf(out, size, "%s", value);
    fclose(f);
    return value != NULL;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *out, int size, const char *file)
{
    if (size <= 0)
        return 0;
    if (!lookup(file, section, key, out, size))
        snprintf(out, size, "%s", def ? def : "");
    return (int)strlen(out);
}

int GetPrivateProfileInt(const char *section, const char *key, int def, const char *file)
{
    char value[64];
    return lookup(file, section, key, value, sizeof value) ? (int)strtol(value, NULL, 10) : def;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
    char line[1024], copy[1024];
    char *old = NULL;
    size_t size = 0;
    int in_section = 0, done = 0;
    FILE *f = open_ini(file, "r");
    if (f) {
        FILE *mem = open_memstream(&old, &size);
        while (fgets(line, sizeof line, f))
            fputs(line, mem);
        fclose(mem);
        fclose(f);
    }
    if (!(f = open_ini(file, "w"))) {
        free(old);
        return 0;
    }
    for (char *p = old, *next; p && *p; p = next) {
        next = strchr(p, '\n');
        next = next ? next + 1 : p + strlen(p);
        snprintf(line, sizeof line, "%.*s", (int)(next - p), p);
        strcpy(copy, line);
        int was_in = in_section;
        if (!done && match_line(copy, section, key, &in_section)) {
            fprintf(f, "%s=%s\n", key, value);
            done = 1;
            continue;
        }
        if (!done && was_in && !in_section) {
            fprintf(f, "%s=%s\n", key, value);
            done = 1;
        }
        fputs(line, f);
        if (line[strlen(line) - 1] != '\n')
            fputc('\n', f);
    }
    if (!done) {
        if (!in_section)
            fprintf(f, "[%s]\n", section);
        fprintf(f, "%s=%s\n", key, value);
    }
    free(old);
    fclose(f);
    return 1;
}

typedef struct {
    FILE *reports;
} device;

static void *open_device(void)
{
    const char *name = getenv("MTC_DEVICE");
    FILE *f = name ? fopen(name, "rb") : NULL;
    device *d;
    if (!f)
        return INVALID_HANDLE_VALUE;
    d = malloc(sizeof *d);
    d->reports = f;
    return d;
}

static int valid(void *h)
{
    return h && h != INVALID_HANDLE_VALUE;
}

void *Uusbd_Open(void)
{
    return open_device();
}

void *Uusbd_OpenPipe(void *husb, unsigned char interface_num, unsigned char pipe_num)
{
    return valid(husb) ? open_device() : INVALID_HANDLE_VALUE;
}

void Uusbd_Close(void *husb)
{
    if (valid(husb)) {
        fclose(((device *)husb)->reports);
        free(husb);
    }
}

#pragma pack(push, 1)
typedef struct {
    uint8_t bLength, bDescriptorType;
    uint16_t bcdUSB;
    uint8_t bDeviceClass, bDeviceSubClass, bDeviceProtocol, bMaxPacketSize0;
    uint16_t idVendor, idProduct, bcdDevice;
    uint8_t iManufacturer, iProduct, iSerialNumber, bNumConfigurations;
} usb_device_descriptor;
#pragma pack(pop)

int Uusbd_GetDeviceDescriptor(void *husb, usb_device_descriptor *descriptor)
{
    unsigned vendor = 0, product = 0;
    const char *id = getenv("MTC_DEVICE_ID");
    if (!valid(husb))
        return 0;
    if (id)
        sscanf(id, "%x:%x", &vendor, &product);
    memset(descriptor, 0, sizeof *descriptor);
    descriptor->bLength = sizeof *descriptor;
    descriptor->bDescriptorType = 1;
    descriptor->idVendor = (uint16_t)vendor;
    descriptor->idProduct = (uint16_t)product;
    descriptor->bNumConfigurations = 1;
    return 1;
}

int ReadFile(void *file, unsigned char *buffer, int count, int *read, void *overlapped)
{
    if (!valid(file))
        return 0;
    *read = (int)fread(buffer, 1, count, ((device *)file)->reports);
    return 1;
}
