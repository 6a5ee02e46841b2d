/* Stand-in for coredll.dll, the phone's system library, which this machine lacks.
   Build: gcc -shared -fPIC -o bin/coredll.dll stubs/coredll.c
   Each call prints one line naming itself and its arguments to standard error (and appends it to
   the file named by COREDLL_LOG, when set), then reports success. */
#include <stdio.h>
#include <stdlib.h>
#include <stdarg.h>
#include <stdint.h>

typedef struct { uint16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;

static void say(const char *fmt, ...)
{
    va_list ap;
    const char *log = getenv("COREDLL_LOG");
    va_start(ap, fmt); fprintf(stderr, "coredll: "); vfprintf(stderr, fmt, ap); fprintf(stderr, "\n"); va_end(ap);
    fflush(stderr);
    if (log) {
        FILE *f = fopen(log, "a");
        if (f) { va_start(ap, fmt); vfprintf(f, fmt, ap); fprintf(f, "\n"); va_end(ap); fclose(f); }
    }
}

/* Windows CE strings are UTF-16: this writes one as UTF-8 into out. */
static const char *utf8(const uint16_t *s, char *out, size_t size)
{
    size_t n = 0;
    if (!s) return "(null)";
    for (; *s && n + 4 < size; s++) {
        uint32_t c = *s;
        if (c < 0x80) out[n++] = (char)c;
        else if (c < 0x800) { out[n++] = 0xC0 | (c >> 6); out[n++] = 0x80 | (c & 0x3F); }
        else { out[n++] = 0xE0 | (c >> 12); out[n++] = 0x80 | ((c >> 6) & 0x3F); out[n++] = 0x80 | (c & 0x3F); }
    }
    out[n] = 0;
    return out;
}

int PowerPolicyNotify(int dwMessage, int dwData)
{
    say("PowerPolicyNotify message=%d data=%d", dwMessage, dwData);
    return 1;
}

int SetSystemPowerState(const char *psState, int StateFlags, int Options)
{
    say("SetSystemPowerState state=%s flags=0x%X options=0x%X", psState ? psState : "(null)", StateFlags, Options);
    return 0;
}

void keybd_event(unsigned char bVk, unsigned char bScan, int dwFlags, int dwExtraInfo)
{
    say("keybd_event key=0x%02X %s", bVk, (dwFlags & 2) ? "up" : "down");
}

int CeRunAppAtTime(const uint16_t *pwszAppName, const SYSTEMTIME *lpTime)
{
    char app[1024];
    if (lpTime)
        say("CeRunAppAtTime %s at %04u-%02u-%02u %02u:%02u", utf8(pwszAppName, app, sizeof app),
            lpTime->wYear, lpTime->wMonth, lpTime->wDay, lpTime->wHour, lpTime->wMinute);
    else
        say("CeRunAppAtTime %s cancelled", utf8(pwszAppName, app, sizeof app));
    return 1;
}
