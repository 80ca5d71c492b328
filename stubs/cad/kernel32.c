/* Stand-in for the Windows kernel32.dll calls the programs declare: GetCurrentThreadId,
 * GetModuleHandle (the CAD program's message table isimsg11.dll counts as loaded) and
 * GetPrivateProfileString reading an INI file for real. */
#define _GNU_SOURCE
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <sys/syscall.h>
#include <unistd.h>

int GetCurrentThreadId(void) { return (int)syscall(SYS_gettid); }
void *GetModuleHandle(const void *name) { return (void *)0x5001; }
void *GetModuleHandleW(const void *name) { return GetModuleHandle(name); }

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    for (char *e = s + strlen(s); e > s && isspace((unsigned char)e[-1]); ) *--e = 0;
    return s;
}

int GetPrivateProfileStringA(const char *sect, const char *key, const char *def, char *buf, int size, const char *file)
{
    char path[4096], line[4096], *v = NULL;
    snprintf(path, sizeof path, "%s", file ? file : "");
    for (char *c = path; *c; c++) if (*c == '\\') *c = '/';
    FILE *f = fopen(path, "r");
    int in = 0;
    while (f && !v && fgets(line, sizeof line, f)) {
        char *s = trim(line), *eq = strchr(s, '=');
        if (*s == '[') { char *e = strchr(s, ']'); if (e) *e = 0; in = !strcasecmp(trim(s + 1), sect); }
        else if (in && eq) { *eq = 0; if (!strcasecmp(trim(s), key)) v = trim(eq + 1); }
    }
    if (size <= 0) { if (f) fclose(f); return 0; }
    snprintf(buf, size, "%s", v ? v : def ? def : "");
    if (f) fclose(f);
    return strlen(buf);
}
int GetPrivateProfileString(const char *s, const char *k, const char *d, char *b, int n, const char *f)
{
    return GetPrivateProfileStringA(s, k, d, b, n, f);
}
