/* Stands in for the two INI-file functions of Windows' kernel32.dll that ObneDex's Ini/IniFile.vb
 * calls through P/Invoke: GetPrivateProfileString and WritePrivateProfileString. Mono marshals the
 * strings as UTF-8; the web app's config maps "kernel32" to this library (dllmap). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>

/* The file as lines; each line keeps its own end-of-line. */
typedef struct { char **line; int count; } ini_t;

static void ini_load(const char *path, ini_t *ini)
{
    FILE *f = fopen(path, "rb");
    char *buf = NULL;
    size_t cap = 0;
    ini->line = NULL;
    ini->count = 0;
    if (!f) return;
    while (getline(&buf, &cap, f) != -1) {
        ini->line = realloc(ini->line, (ini->count + 1) * sizeof(char *));
        ini->line[ini->count++] = strdup(buf);
    }
    free(buf);
    fclose(f);
}

static void ini_free(ini_t *ini)
{
    for (int i = 0; i < ini->count; i++) free(ini->line[i]);
    free(ini->line);
}

/* Copies s[0..n) without surrounding blanks into out. */
static void trimmed(const char *s, size_t n, char *out)
{
    while (n && (*s == ' ' || *s == '\t')) { s++; n--; }
    while (n && strchr(" \t\r\n", s[n - 1])) n--;
    memmove(out, s, n);
    out[n] = 0;
}

/* Section name when the line is "[name]", else NULL (caller frees). */
static char *section_of(const char *line)
{
    const char *p = line, *e;
    while (*p == ' ' || *p == '\t') p++;
    if (*p != '[' || !(e = strchr(p, ']'))) return NULL;
    char *name = malloc(e - p);
    trimmed(p + 1, e - p - 1, name);
    return name;
}

/* Index of the line "key=value" in section, or -1; *last is the last line of that section
 * (-1 when the section is missing). */
static int find_key(ini_t *ini, const char *section, const char *key, int *last)
{
    int in = 0, found = -1;
    *last = -1;
    for (int i = 0; i < ini->count; i++) {
        char *name = section_of(ini->line[i]);
        if (name) {
            in = strcasecmp(name, section) == 0;
            free(name);
            if (in) *last = i;
            continue;
        }
        if (!in) continue;
        const char *p = ini->line[i] + strspn(ini->line[i], " \t");
        if (*p && !strchr(";\r\n", *p)) *last = i;
        const char *eq = strchr(ini->line[i], '=');
        char k[1024];
        if (!eq || eq - ini->line[i] >= (long)sizeof k) continue;
        trimmed(ini->line[i], eq - ini->line[i], k);
        if (found < 0 && k[0] != ';' && strcasecmp(k, key) == 0) found = i;
    }
    return found;
}

/* Reads [section] key from file into ret (at most size-1 characters and the terminator); a missing
 * file, section or key gives def. Returns the number of characters copied. */
int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *ret, int size, const char *file)
{
    ini_t ini;
    int last, i;
    char *value = NULL;
    if (size <= 0) return 0;
    if (file && section && key) {
        ini_load(file, &ini);
        if ((i = find_key(&ini, section, key, &last)) >= 0) {
            const char *v = strchr(ini.line[i], '=') + 1;
            value = malloc(strlen(v) + 1);
            trimmed(v, strlen(v), value);
            size_t n = strlen(value);
            if (n >= 2 && (value[0] == '"' || value[0] == '\'') && value[n - 1] == value[0]) {
                memmove(value, value + 1, n - 2);
                value[n - 2] = 0;
            }
        }
        ini_free(&ini);
    }
    if (!value) {
        value = strdup(def ? def : "");
        trimmed(value, strlen(value), value);
    }
    int n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(ret, value, n);
    ret[n] = 0;
    free(value);
    return n;
}

/* Writes key=val into [section] of file, creating the file, section or key as needed; a NULL val
 * removes the key. Returns nonzero on success. IniFile.vb declares the result As Long. */
int64_t WritePrivateProfileString(const char *section, const char *key, const char *val, const char *file)
{
    ini_t ini;
    int last, i;
    if (!section || !key || !file) return 0;
    ini_load(file, &ini);
    const char *eol = (ini.count && strstr(ini.line[0], "\r\n")) ? "\r\n" : "\n";
    char *entry = NULL;
    if (val) {
        entry = malloc(strlen(key) + strlen(val) + 4);
        sprintf(entry, "%s=%s%s", key, val, eol);
    }
    i = find_key(&ini, section, key, &last);
    if (i >= 0) {
        free(ini.line[i]);
        ini.line[i] = entry;
    } else if (entry) {
        /* New key after the section's last entry, or a new section at the end of the file. */
        int at = last >= 0 ? last + 1 : ini.count;
        int add = last >= 0 ? 1 : 2;
        ini.line = realloc(ini.line, (ini.count + add) * sizeof(char *));
        if (at > 0 && !strchr(ini.line[at - 1], '\n')) {          /* last line without end-of-line */
            ini.line[at - 1] = realloc(ini.line[at - 1], strlen(ini.line[at - 1]) + 3);
            strcat(ini.line[at - 1], eol);
        }
        memmove(ini.line + at + add, ini.line + at, (ini.count - at) * sizeof(char *));
        if (last < 0) {
            ini.line[at] = malloc(strlen(section) + 5);
            sprintf(ini.line[at], "[%s]%s", section, eol);
        }
        ini.line[at + add - 1] = entry;
        ini.count += add;
    }
    FILE *f = fopen(file, "wb");
    if (f)
        for (int j = 0; j < ini.count; j++)
            if (ini.line[j]) fputs(ini.line[j], f);
    ini_free(&ini);
    return f && fclose(f) == 0;
}
