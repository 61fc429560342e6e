/* Part of libwinapi.so, the stand-in for Windows API entries. The one kernel32 entry that the plug-ins reach here:
 * GetPrivateProfileString, reading a key of a section of an INI file (ANSI strings). */
#include <stdio.h>
#include <string.h>
#include <strings.h>

/* Copies at most size - 1 characters and ends them; the rest of the buffer is left alone. */
static unsigned int copy(char *out, const char *value, unsigned int size)
{
    size_t n = strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(out, value, n);
    out[n] = '\0';
    return (unsigned int)n;
}

static char *trim(char *s)
{
    char *end;
    while (*s == ' ' || *s == '\t') s++;
    end = s + strlen(s);
    while (end > s && (end[-1] == '\n' || end[-1] == '\r' || end[-1] == ' ' || end[-1] == '\t')) *--end = '\0';
    return s;
}

unsigned int GetPrivateProfileString(const char *app, const char *key, const char *def,
                                     char *out, unsigned int size, const char *file)
{
    char line[4096], section[4096] = "";
    const char *value = def ? def : "";
    FILE *f = fopen(file, "r");
    if (size == 0) return 0;
    if (f) {
        while (fgets(line, sizeof line, f)) {
            char *l = trim(line), *eq;
            size_t n = strlen(l);
            if (l[0] == '[' && n > 1 && l[n - 1] == ']') {
                l[n - 1] = '\0';
                strcpy(section, l + 1);
            } else if ((eq = strchr(l, '=')) && strcasecmp(section, app) == 0) {
                *eq = '\0';
                if (strcasecmp(trim(l), key) == 0) {
                    fclose(f);
                    return copy(out, trim(eq + 1), size);
                }
            }
        }
        fclose(f);
    }
    return copy(out, value, size);
}
