/*
 * Stand-in for the two INI calls of Windows' kernel32 that frmEditor makes:
 * GetPrivateProfileStringA and WritePrivateProfileStringA. Mono loads it for
 * DllImport "kernel32" as libkernel32.so. Sections are "[name]" lines, keys are
 * "key=value" lines; names are compared without case.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <sys/stat.h>

typedef struct {
    char **lines;
    int count;
    const char *eol;
} IniFile;

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) end--;
    *end = '\0';
    return s;
}

/* Reads the file as lines without their endings; returns 0 when it can't be opened. */
static int load(const char *path, IniFile *ini)
{
    FILE *f = fopen(path, "rb");
    char buf[4096];
    ini->lines = NULL;
    ini->count = 0;
    ini->eol = "\r\n";
    if (!f) return 0;
    ini->eol = "\n";
    while (fgets(buf, sizeof buf, f)) {
        size_t n = strcspn(buf, "\r\n");
        if (buf[n] == '\r') ini->eol = "\r\n";
        buf[n] = '\0';
        ini->lines = realloc(ini->lines, (ini->count + 1) * sizeof *ini->lines);
        ini->lines[ini->count++] = strdup(buf);
    }
    fclose(f);
    return 1;
}

static void release(IniFile *ini)
{
    int i;
    for (i = 0; i < ini->count; i++) free(ini->lines[i]);
    free(ini->lines);
}

/* The section's name when the line is a section header, else NULL. */
static char *header(const char *line, char *name, size_t size)
{
    const char *s = line, *close;
    while (isspace((unsigned char)*s)) s++;
    if (*s != '[' || !(close = strchr(s, ']'))) return NULL;
    snprintf(name, size, "%.*s", (int)(close - s - 1), s + 1);
    return trim(name);
}

/* The index of the section's header line, or -1. */
static int find_section(const IniFile *ini, const char *section)
{
    char name[4096], *h;
    int i;
    for (i = 0; i < ini->count; i++)
        if ((h = header(ini->lines[i], name, sizeof name)) && strcasecmp(h, section) == 0)
            return i;
    return -1;
}

/* The index of the key's line inside the section that starts at start, or -1; *end is
 * set to the line after the section's last non-blank line. */
static int find_key(const IniFile *ini, int start, const char *key, int *end, char **value)
{
    char name[4096], *eq;
    int i;
    *end = start + 1;
    for (i = start + 1; i < ini->count && !header(ini->lines[i], name, sizeof name); i++) {
        snprintf(name, sizeof name, "%s", ini->lines[i]);
        if (*trim(name) != '\0') *end = i + 1;
        if (!(eq = strchr(name, '='))) continue;
        *eq = '\0';
        if (strcasecmp(trim(name), key) == 0) {
            if (value) *value = trim(ini->lines[i] + (eq - name) + 1);
            return i;
        }
    }
    return -1;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *returned, int size, const char *path)
{
    IniFile ini;
    const char *value = def ? def : "";
    char *found = NULL;
    int start, end, n;
    if (size <= 0) return 0;
    if (load(path, &ini) && (start = find_section(&ini, section)) >= 0
        && find_key(&ini, start, key, &end, &found) >= 0)
        value = found;
    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(returned, value, n);
    returned[n] = '\0';
    release(&ini);
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *path)
{
    IniFile ini;
    FILE *f;
    char *line;
    int start, end, at, i, ok;
    struct stat st;
    if (!section || !key || !value) return 0;
    /* As on Windows, a read-only file is not written, whoever the user is. */
    if (stat(path, &st) == 0 && !(st.st_mode & S_IWUSR)) return 0;
    load(path, &ini);
    line = malloc(strlen(key) + strlen(value) + 2);
    sprintf(line, "%s=%s", key, value);
    start = find_section(&ini, section);
    if (start < 0) {
        char *h = malloc(strlen(section) + 3);
        sprintf(h, "[%s]", section);
        ini.lines = realloc(ini.lines, (ini.count + 2) * sizeof *ini.lines);
        ini.lines[ini.count++] = h;
        ini.lines[ini.count++] = line;
    } else if ((at = find_key(&ini, start, key, &end, NULL)) >= 0) {
        free(ini.lines[at]);
        ini.lines[at] = line;
    } else {
        ini.lines = realloc(ini.lines, (ini.count + 1) * sizeof *ini.lines);
        memmove(ini.lines + end + 1, ini.lines + end, (ini.count - end) * sizeof *ini.lines);
        ini.lines[end] = line;
        ini.count++;
    }
    ok = (f = fopen(path, "wb")) != NULL;
    for (i = 0; ok && i < ini.count; i++)
        ok = fprintf(f, "%s%s", ini.lines[i], ini.eol) >= 0;
    if (f && fclose(f) != 0) ok = 0;
    release(&ini);
    return ok;
}
