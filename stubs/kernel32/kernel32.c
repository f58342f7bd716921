/*
 * Stand-in for the two INI functions of the Windows DLL kernel32 that IniFile and ConfigFile
 * declare (GetPrivateProfileStringA, WritePrivateProfileStringA). Built as libkernel32.so beside
 * the program, where Mono finds it for Lib "kernel32". It reads and writes plain INI files:
 * [section] lines followed by key=value lines; section and key names match without regard to case.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { char **lines; int count; } ini_t;

static char *trim(char *s)
{
    char *e;
    while (*s == ' ' || *s == '\t') s++;
    e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t' || e[-1] == '\r' || e[-1] == '\n')) *--e = 0;
    return s;
}

static void ini_load(ini_t *ini, const char *file)
{
    char buf[4096];
    FILE *f = fopen(file, "rb");
    ini->lines = NULL;
    ini->count = 0;
    if (!f) return;
    while (fgets(buf, sizeof buf, f)) {
        ini->lines = realloc(ini->lines, sizeof(char *) * (ini->count + 1));
        ini->lines[ini->count++] = strdup(trim(buf));
    }
    fclose(f);
}

static int ini_save(ini_t *ini, const char *file)
{
    int i;
    FILE *f = fopen(file, "wb");
    if (!f) return 0;
    for (i = 0; i < ini->count; i++) fprintf(f, "%s\r\n", ini->lines[i]);
    return fclose(f) == 0;
}

static void ini_free(ini_t *ini)
{
    int i;
    for (i = 0; i < ini->count; i++) free(ini->lines[i]);
    free(ini->lines);
}

/* Index of the line "[section]", or -1. */
static int find_section(ini_t *ini, const char *section)
{
    int i;
    size_t n = strlen(section);
    for (i = 0; i < ini->count; i++) {
        const char *l = ini->lines[i];
        if (l[0] == '[' && strncasecmp(l + 1, section, n) == 0 && l[n + 1] == ']') return i;
    }
    return -1;
}

/* First line after the section's own lines. */
static int section_end(ini_t *ini, int sec)
{
    int i = sec + 1;
    while (i < ini->count && ini->lines[i][0] != '[') i++;
    return i;
}

/* Index of the line "key=..." inside the section, or -1. */
static int find_key(ini_t *ini, int sec, const char *key)
{
    int i, end = section_end(ini, sec);
    for (i = sec + 1; i < end; i++) {
        char *eq = strchr(ini->lines[i], '=');
        if (eq && ini->lines[i][0] != ';') {
            char name[4096];
            size_t n = (size_t)(eq - ini->lines[i]);
            if (n >= sizeof name) continue;
            memcpy(name, ini->lines[i], n);
            name[n] = 0;
            if (strcasecmp(trim(name), key) == 0) return i;
        }
    }
    return -1;
}

static void remove_lines(ini_t *ini, int from, int to)
{
    int i;
    for (i = from; i < to; i++) free(ini->lines[i]);
    memmove(ini->lines + from, ini->lines + to, sizeof(char *) * (ini->count - to));
    ini->count -= to - from;
}

static void insert_line(ini_t *ini, int at, char *line)
{
    ini->lines = realloc(ini->lines, sizeof(char *) * (ini->count + 1));
    memmove(ini->lines + at + 1, ini->lines + at, sizeof(char *) * (ini->count - at));
    ini->lines[at] = line;
    ini->count++;
}

static char *key_line(const char *key, const char *value)
{
    char *l = malloc(strlen(key) + strlen(value) + 2);
    sprintf(l, "%s=%s", key, value);
    return l;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    ini_t ini;
    int sec, k;
    const char *value = def ? def : "";
    int n;

    if (!buffer || size <= 0) return 0;
    ini_load(&ini, file);
    if (section && key && (sec = find_section(&ini, section)) >= 0 && (k = find_key(&ini, sec, key)) >= 0)
        value = trim(strchr(ini.lines[k], '=') + 1);
    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(buffer, value, n);
    buffer[n] = 0;
    ini_free(&ini);
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    ini_t ini;
    int sec, k, ok;

    if (!section) return 0;
    ini_load(&ini, file);
    sec = find_section(&ini, section);
    if (!key) {
        if (sec >= 0) remove_lines(&ini, sec, section_end(&ini, sec));
    } else if (!value) {
        if (sec >= 0 && (k = find_key(&ini, sec, key)) >= 0) remove_lines(&ini, k, k + 1);
    } else if (sec < 0) {
        char *head = malloc(strlen(section) + 3);
        sprintf(head, "[%s]", section);
        insert_line(&ini, ini.count, head);
        insert_line(&ini, ini.count, key_line(key, value));
    } else if ((k = find_key(&ini, sec, key)) >= 0) {
        free(ini.lines[k]);
        ini.lines[k] = key_line(key, value);
    } else {
        int end = section_end(&ini, sec);
        while (end > sec + 1 && ini.lines[end - 1][0] == 0) end--;
        insert_line(&ini, end, key_line(key, value));
    }
    ok = ini_save(&ini, file);
    ini_free(&ini);
    return ok;
}
