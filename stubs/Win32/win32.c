/* Stand-in for the Windows calls the LMU plug-in imports, for Mono on Linux (mapped by the
 * plug-in's .dll.config): KERNEL32's GetPrivateProfileString, WritePrivateProfileString and
 * GetPrivateProfileInt on real INI files, and User32's EnableWindow.
 * Strings arrive as UTF-8 (Mono's marshalling of a DllImport without CharSet); a backslash in a
 * file path is a folder separator. Section and key names match without regard to case, as on
 * Windows; written files use CRLF line ends. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct {
    char **lines;
    size_t count;
} ini_t;

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

/* Trims blanks (and line ends) from both sides, in place. */
static char *trim(char *s)
{
    char *end;
    while (*s == ' ' || *s == '\t')
        s++;
    end = s + strlen(s);
    while (end > s && (end[-1] == ' ' || end[-1] == '\t' || end[-1] == '\r' || end[-1] == '\n'))
        *--end = '\0';
    return s;
}

static void ini_add(ini_t *ini, size_t at, const char *line)
{
    ini->lines = realloc(ini->lines, (ini->count + 1) * sizeof(char *));
    memmove(ini->lines + at + 1, ini->lines + at, (ini->count - at) * sizeof(char *));
    ini->lines[at] = strdup(line);
    ini->count++;
}

static void ini_remove(ini_t *ini, size_t at)
{
    free(ini->lines[at]);
    memmove(ini->lines + at, ini->lines + at + 1, (ini->count - at - 1) * sizeof(char *));
    ini->count--;
}

/* A missing file loads as an empty one. */
static void ini_load(const char *file, ini_t *ini)
{
    char *path = unix_path(file), *line = NULL;
    size_t cap = 0;
    ssize_t n;
    FILE *f = fopen(path, "rb");
    ini->lines = NULL;
    ini->count = 0;
    free(path);
    if (!f)
        return;
    while ((n = getline(&line, &cap, f)) >= 0) {
        while (n > 0 && (line[n - 1] == '\n' || line[n - 1] == '\r'))
            line[--n] = '\0';
        ini_add(ini, ini->count, line);
    }
    free(line);
    fclose(f);
}

static int ini_save(const char *file, const ini_t *ini)
{
    char *path = unix_path(file);
    FILE *f = fopen(path, "wb");
    size_t i;
    int ok;
    free(path);
    if (!f)
        return 0;
    for (i = 0; i < ini->count; i++)
        fprintf(f, "%s\r\n", ini->lines[i]);
    ok = ferror(f) == 0;
    return fclose(f) == 0 && ok;
}

static void ini_free(ini_t *ini)
{
    while (ini->count > 0)
        ini_remove(ini, ini->count - 1);
    free(ini->lines);
}

/* The section name of a "[name]" line (in buf), or NULL for another line. */
static char *section_of(const char *line, char *buf, size_t size)
{
    char *s, *end;
    snprintf(buf, size, "%s", line);
    s = trim(buf);
    if (*s != '[' || !(end = strchr(s, ']')))
        return NULL;
    *end = '\0';
    return trim(s + 1);
}

/* Index of the section's header line, or -1. */
static long find_section(const ini_t *ini, const char *app)
{
    char buf[1024], *name;
    size_t i;
    for (i = 0; i < ini->count; i++)
        if ((name = section_of(ini->lines[i], buf, sizeof buf)) && strcasecmp(name, app) == 0)
            return (long)i;
    return -1;
}

/* Index just past the section's last line. */
static size_t section_end(const ini_t *ini, long header)
{
    char buf[1024];
    size_t i = (size_t)header + 1;
    while (i < ini->count && !section_of(ini->lines[i], buf, sizeof buf))
        i++;
    return i;
}

/* Index of the key's line in the section, or -1; its value (trimmed, in buf) in *value. */
static long find_key(const ini_t *ini, long header, const char *key, char *buf, size_t size, char **value)
{
    size_t i, end = section_end(ini, header);
    char *eq;
    for (i = (size_t)header + 1; i < end; i++) {
        snprintf(buf, size, "%s", ini->lines[i]);
        if (*trim(buf) == ';' || !(eq = strchr(buf, '=')))
            continue;
        *eq = '\0';
        if (strcasecmp(trim(buf), key) == 0) {
            *value = trim(eq + 1);
            return (long)i;
        }
    }
    return -1;
}

/* The key's value (quotes around it removed) in buf, or NULL when the file, section or key is missing. */
static char *read_value(const char *app, const char *key, const char *file, char *buf, size_t size)
{
    ini_t ini;
    long header;
    char *value = NULL;
    size_t n;
    if (!app || !key || !file)
        return NULL;
    ini_load(file, &ini);
    header = find_section(&ini, app);
    if (header < 0 || find_key(&ini, header, key, buf, size, &value) < 0)
        value = NULL;
    ini_free(&ini);
    if (value && (n = strlen(value)) >= 2 && (value[0] == '"' || value[0] == '\'') && value[n - 1] == value[0]) {
        value[n - 1] = '\0';
        value++;
    }
    return value;
}

unsigned int GetPrivateProfileString(const char *app, const char *key, const char *def,
                                     char *ret, unsigned int size, const char *file)
{
    char buf[4096], defbuf[4096];
    const char *value;
    size_t n;
    if (!ret || size == 0)
        return 0;
    value = read_value(app, key, file, buf, sizeof buf);
    if (!value) {
        snprintf(defbuf, sizeof defbuf, "%s", def ? def : "");
        value = trim(defbuf);
    }
    n = strlen(value);
    if (n > size - 1)
        n = size - 1;
    memcpy(ret, value, n);
    ret[n] = '\0';
    return (unsigned int)n;
}

unsigned int GetPrivateProfileInt(const char *app, const char *key, int def, const char *file)
{
    char buf[4096];
    const char *value = read_value(app, key, file, buf, sizeof buf);
    return value ? (unsigned int)strtol(value, NULL, 10) : (unsigned int)def;
}

/* A NULL key removes the section, a NULL value removes the key; the file is made when missing. */
int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{
    ini_t ini;
    long header, at;
    char buf[4096], *old, *line;
    int ok;
    if (!app || !file)
        return 0;
    ini_load(file, &ini);
    header = find_section(&ini, app);
    if (!key) {
        if (header >= 0) {
            size_t end = section_end(&ini, header);
            while (end-- > (size_t)header)
                ini_remove(&ini, (size_t)header);
        }
    } else if (header >= 0 && (at = find_key(&ini, header, key, buf, sizeof buf, &old)) >= 0) {
        if (value) {
            line = malloc(strlen(key) + strlen(value) + 2);
            sprintf(line, "%s=%s", key, value);
            free(ini.lines[at]);
            ini.lines[at] = line;
        } else {
            ini_remove(&ini, (size_t)at);
        }
    } else if (value) {
        size_t end;
        if (header < 0) {
            snprintf(buf, sizeof buf, "[%s]", app);
            ini_add(&ini, ini.count, buf);
            header = (long)ini.count - 1;
        }
        end = section_end(&ini, header);
        while (end > (size_t)header + 1 && (snprintf(buf, sizeof buf, "%s", ini.lines[end - 1]), *trim(buf) == '\0'))
            end--;
        line = malloc(strlen(key) + strlen(value) + 2);
        sprintf(line, "%s=%s", key, value);
        ini_add(&ini, end, line);
        free(line);
    }
    ok = ini_save(file, &ini);
    ini_free(&ini);
    return ok;
}

/* User32: records which windows are disabled; returns nonzero when the window was disabled before. */
static void **disabled;
static size_t disabled_count;

int EnableWindow(void *hwnd, int enable)
{
    size_t i;
    for (i = 0; i < disabled_count && disabled[i] != hwnd; i++)
        ;
    if (i < disabled_count) {
        if (enable)
            disabled[i] = disabled[--disabled_count];
        return 1;
    }
    if (!enable) {
        disabled = realloc(disabled, (disabled_count + 1) * sizeof(void *));
        disabled[disabled_count++] = hwnd;
    }
    return 0;
}
