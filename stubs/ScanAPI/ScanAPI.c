/*
 * Stand-in for ScanAPI.dll, the handheld's native scanner library (a device that cannot be had
 * here). It keeps the window handle and message ids that FenleRio.Scan registers, reports one
 * scanner as inserted after ScanInit, posts the data message on ScanTrigger, and hands
 * ScanGetData the tag that the person holds to the reader: the text of the environment variable
 * SCANAPI_TAG at the moment of the trigger (no variable, no read).
 *
 * Messages are posted as on the device, asynchronously: through Mono's embedding API this code
 * calls System.Windows.Forms.XplatUI.PostMessage, which queues the message for the window; the
 * message loop delivers it to the window's WndProc later.
 *
 * Build: gcc -shared -fPIC -o libScanAPI.so ScanAPI.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

/* Same order as FenleRio.Scan.ScanResult. */
enum { SR_SUCCESS, SR_INVALID_SCANNER_HANDLE, SR_SCANNER_NOT_OPEN, SR_WAVFILE_NOT_FOUND,
       SR_TOO_MANY_USERS, SR_NOT_INITIALIZED, SR_NO_DATA };
enum { GRS_NONE, GRS_MESSAGEBEEP, GRS_WAVEFILE };

#define SCANNER ((void *)0x5ca1)

static void *g_hwnd, *g_data_hwnd, *g_chs_hwnd;
static unsigned g_insertion_msg, g_removal_msg, g_data_msg, g_chs_msg;
static int g_initialized, g_open;
static char g_data[256];

typedef void *(*fn0)(void);
typedef void *(*fn1)(void *);
typedef void *(*fn_name)(const char *, void *, void *);
typedef void *(*fn_class)(void *, const char *, const char *);
typedef void *(*fn_method)(void *, const char *, int);
typedef void *(*fn_invoke)(void *, void *, void **, void **);

/* System.Windows.Forms.XplatUI.PostMessage(hwnd, msg, wParam, lParam) in the running mono. */
static int post(void *hwnd, unsigned msg, void *wparam, void *lparam)
{
    static void *method;
    if (!method) {
        void *name, *assembly, *klass;
        /* The caller's domain (a test runner's own, say); a thread of no domain joins the root. */
        if (!((fn0)dlsym(RTLD_DEFAULT, "mono_domain_get"))())
            ((fn1)dlsym(RTLD_DEFAULT, "mono_thread_attach"))(((fn0)dlsym(RTLD_DEFAULT, "mono_get_root_domain"))());
        name = ((fn_name)dlsym(RTLD_DEFAULT, "mono_assembly_name_new"))("System.Windows.Forms", NULL, NULL);
        assembly = name ? ((fn1)dlsym(RTLD_DEFAULT, "mono_assembly_loaded"))(name) : NULL;
        if (!assembly)
            return 0;
        klass = ((fn_class)dlsym(RTLD_DEFAULT, "mono_class_from_name"))(
            ((fn1)dlsym(RTLD_DEFAULT, "mono_assembly_get_image"))(assembly), "System.Windows.Forms", "XplatUI");
        method = ((fn_method)dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name"))(klass, "PostMessage", 4);
        if (!method)
            return 0;
    }
    int32_t m = (int32_t)msg;
    void *args[] = { &hwnd, &m, &wparam, &lparam };
    void *exc = NULL;
    ((fn_invoke)dlsym(RTLD_DEFAULT, "mono_runtime_invoke"))(method, NULL, args, &exc);
    return exc == NULL;
}

int ScanInit(void *hwnd, unsigned insertion_msg, unsigned removal_msg)
{
    g_hwnd = hwnd;
    g_insertion_msg = insertion_msg;
    g_removal_msg = removal_msg;
    g_initialized = 1;
    post(g_hwnd, g_insertion_msg, NULL, SCANNER);
    return SR_SUCCESS;
}

int ScanDeinit(void)
{
    g_initialized = g_open = 0;
    return SR_SUCCESS;
}

int ScanOpenDevice(void *h)
{
    if (!g_initialized)
        return SR_NOT_INITIALIZED;
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    if (g_open)
        return SR_TOO_MANY_USERS;
    g_open = 1;
    return SR_SUCCESS;
}

int ScanCloseDevice(void *h)
{
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    g_open = 0;
    return SR_SUCCESS;
}

int ScanRequestDataEvents(void *h, void *hwnd, unsigned data_msg)
{
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    g_data_hwnd = hwnd;
    g_data_msg = data_msg;
    return SR_SUCCESS;
}

int ScanGetStatus(void *h)
{
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    return g_open ? SR_SUCCESS : SR_SCANNER_NOT_OPEN;
}

int ScanTrigger(void *h)
{
    const char *tag = getenv("SCANAPI_TAG");
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    if (!g_open)
        return SR_SCANNER_NOT_OPEN;
    if (tag && *tag) {
        strncpy(g_data, tag, sizeof g_data - 1);
        post(g_data_hwnd, g_data_msg, NULL, SCANNER);
    }
    return SR_SUCCESS;
}

int ScanAbort(void *h)
{
    return h == SCANNER ? SR_SUCCESS : SR_INVALID_SCANNER_HANDLE;
}

/* Copies the last read tag, zero-terminated and cut to the room of *size, into buffer; *size
   becomes the length copied. The tag is read once. */
int ScanGetData(void *h, char *buffer, int *size)
{
    int len = (int)strlen(g_data);
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    if (!len)
        return SR_NO_DATA;
    if (len >= *size)
        len = *size - 1;
    memcpy(buffer, g_data, len);
    buffer[len] = 0;
    *size = len;
    g_data[0] = 0;
    return SR_SUCCESS;
}

int ScanEnableCHS(void *hwnd, unsigned msg)
{
    g_chs_hwnd = hwnd;
    g_chs_msg = msg;
    return SR_SUCCESS;
}

int ScanDisableCHS(void *h)
{
    g_chs_hwnd = NULL;
    return SR_SUCCESS;
}

int IsScannerConnected(void)
{
    return g_initialized;
}

int ScanSendCmdtoCHS(void *h, const unsigned char *cmd, unsigned length, int timeout)
{
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    return g_chs_hwnd ? SR_SUCCESS : SR_SCANNER_NOT_OPEN;
}

int ScanSetGoodReadSound(void *h, int type, const char *file)
{
    if (h != SCANNER)
        return SR_INVALID_SCANNER_HANDLE;
    if (type == GRS_WAVEFILE && access(file, R_OK) != 0)
        return SR_WAVFILE_NOT_FOUND;
    return SR_SUCCESS;
}
