/* Stand-in for the Windows user32.dll calls the programs declare: the CAD session's one main
 * window (shown while $CADSTUB_DRAWING names a drawing, owned by this process, whose id is the
 * session id) and LoadStringW for the CAD program's message table isimsg11.dll (a neutral text
 * naming the id). */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define MAIN_WND ((void *)0x1001)
/* the title prefix MgSession.GetWindows looks for, then the stand-in's own words */
static const char title[] = "MicroGDS (stand-in session)", cls[] = "CadStandInMain";

int EnumWindows(int (*cb)(void *, int), int lparam)
{
    if (getenv("CADSTUB_DRAWING")) cb(MAIN_WND, lparam);
    return 1;
}
int GetWindowThreadProcessId(void *w, int *pid)
{
    if (w != MAIN_WND) return 0;
    if (pid) *pid = getpid();
    return getpid();
}
static int copy(char *buf, int max, const char *s)
{
    if (max <= 0) return 0;
    snprintf(buf, max, "%s", s);
    return strlen(buf);
}
int GetWindowTextA(void *w, char *buf, int max) { return w == MAIN_WND ? copy(buf, max, title) : 0; }
int GetClassNameA(void *w, char *buf, int max) { return w == MAIN_WND ? copy(buf, max, cls) : 0; }
int AttachThreadInput(int from, int to, int attach) { return 1; }
int IsWindow(void *w) { return w == MAIN_WND; }
int SetForegroundWindow(void *w) { return w == MAIN_WND; }

int LoadStringW(void *module, unsigned id, uint16_t **out, int max)
{
    static struct { unsigned id; uint16_t text[64]; } cache[32];
    static int n;
    int i = 0, len;
    while (i < n && cache[i].id != id) i++;
    if (i == n) {
        char s[64];
        snprintf(s, sizeof s, id == 216 ? "stand-in message %u: {0}" : "stand-in message %u", id);
        i = n < 32 ? n++ : 31;
        cache[i].id = id;
        for (len = 0; s[len]; len++) cache[i].text[len] = s[len];
        cache[i].text[len] = 0;
    }
    for (len = 0; cache[i].text[len]; len++) {}
    if (max == 0) { *out = cache[i].text; return len; }
    uint16_t *buf = (uint16_t *)out;
    if (len > max - 1) len = max - 1;
    memcpy(buf, cache[i].text, len * 2);
    buf[len] = 0;
    return len;
}

/* SendMessageA as 007's ZoomTrackBar sends it to its trackbar (TBM_SETSEL, TBM_GETCHANNELRECT):
 * there is no native trackbar window here, so nothing is done and an asked-for RECT is empty. */
int SendMessageA(int hwnd, int msg, int wparam, int *lparam)
{
    if (msg == 0x041A && lparam) memset(lparam, 0, 4 * sizeof(int));
    return 0;
}
