/*
 * Stand-in for the Windows DLLs File Lister calls, for running it on Mono (see README).
 * Mapped by App.config (Mono dllmap): kernel32 -> the six *PrivateProfile* functions that
 * Config.vb declares, user32 -> GetDC/ReleaseDC, shlwapi.dll -> PathCompactPathA.
 * Only what the program calls is here. INI files hold "[section]" and "key=value" lines;
 * names are matched without regard to case; lines are written back ending in CRLF.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct {
    char **lines;
    int count;
} Ini;

/* Trims spaces at both ends, in place. */
static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

static void insert_line(Ini *ini, int at, const char *text)
{
    ini->lines = realloc(ini->lines, sizeof(char *) * (ini->count + 1));
    memmove(ini->lines + at + 1, ini->lines + at, sizeof(char *) * (ini->count - at));
    ini->lines[at] = strdup(text);
    ini->count++;
}

static void remove_line(Ini *ini, int at)
{
    free(ini->lines[at]);
    memmove(ini->lines + at, ini->lines + at + 1, sizeof(char *) * (ini->count - at - 1));
    ini->count--;
}

/* Reads the file into lines; a missing file gives no lines. */
static void load(const char *file, Ini *ini)
{
    FILE *f = fopen(file, "rb");
    char *data, *p, *nl;
    long size;
    ini->lines = NULL;
    ini->count = 0;
    if (!f) return;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    data = calloc(size + 1, 1);
    size = (long)fread(data, 1, size, f);
    fclose(f);
    p = data;
    if (size >= 3 && memcmp(p, "\xEF\xBB\xBF", 3) == 0) p += 3;
    while (*p) {
        nl = strchr(p, '\n');
        if (nl) *nl = '\0';
        if (nl && nl > p && nl[-1] == '\r') nl[-1] = '\0';
        insert_line(ini, ini->count, p);
        if (!nl) break;
        p = nl + 1;
    }
    free(data);
}

static int save(const char *file, Ini *ini)
{
    FILE *f = fopen(file, "wb");
    int i;
    if (!f) return 0;
    for (i = 0; i < ini->count; i++) fprintf(f, "%s\r\n", ini->lines[i]);
    return fclose(f) == 0;
}

static void release(Ini *ini)
{
    while (ini->count > 0) remove_line(ini, ini->count - 1);
    free(ini->lines);
}

/* Copies a section name out of a "[name]" line; returns 0 when the line is no header. */
static int header_name(const char *line, char *name, size_t size)
{
    char buf[1024], *t, *close;
    snprintf(buf, sizeof buf, "%s", line);
    t = trim(buf);
    if (*t != '[' || !(close = strchr(t, ']'))) return 0;
    *close = '\0';
    snprintf(name, size, "%s", trim(t + 1));
    return 1;
}

/* Index of the section's header line, or -1. */
static int find_section(Ini *ini, const char *section)
{
    char name[1024];
    int i;
    for (i = 0; i < ini->count; i++)
        if (header_name(ini->lines[i], name, sizeof name) && strcasecmp(name, section) == 0) return i;
    return -1;
}

/* Index of the line after the section's last line. */
static int section_end(Ini *ini, int header)
{
    char name[1024];
    int i = header + 1;
    while (i < ini->count && !header_name(ini->lines[i], name, sizeof name)) i++;
    return i;
}

/* Index of the key's line in the section, or -1; value (if asked) points into the line. */
static int find_key(Ini *ini, int header, const char *key, char **value)
{
    int i, end = section_end(ini, header);
    char *eq, *k;
    for (i = header + 1; i < end; i++) {
        char buf[1024];
        snprintf(buf, sizeof buf, "%s", ini->lines[i]);
        if (!(eq = strchr(buf, '='))) continue;
        *eq = '\0';
        k = trim(buf);
        if (strcasecmp(k, key) == 0) {
            if (value) *value = trim(strchr(ini->lines[i], '=') + 1);
            return i;
        }
    }
    return -1;
}

/* Header index of the section, which is added at the end of the file when missing. */
static int add_section(Ini *ini, const char *section)
{
    char line[1024];
    int header = find_section(ini, section);
    if (header >= 0) return header;
    snprintf(line, sizeof line, "[%s]", section);
    insert_line(ini, ini->count, line);
    return ini->count - 1;
}

/* Copies a list of NUL-ended entries, ending it with one more NUL. Returns the count without
 * the final NUL, or size - 2 when the buffer was too small. */
static int copy_list(char *buffer, int size, char **items, int count)
{
    int used = 0, i;
    if (size < 2) return 0;
    for (i = 0; i < count; i++) {
        int len = (int)strlen(items[i]);
        if (used + len + 2 > size) {
            if (size - 2 > used) memcpy(buffer + used, items[i], size - 2 - used);
            buffer[size - 2] = buffer[size - 1] = '\0';
            return size - 2;
        }
        memcpy(buffer + used, items[i], len + 1);
        used += len + 1;
    }
    buffer[used] = '\0';
    if (used == 0) buffer[1] = '\0';
    return used;
}

/* The key's value in the loaded file, or NULL when the section or key is missing. */
static char *lookup(Ini *ini, const char *section, const char *key)
{
    char *value = NULL;
    int header = find_section(ini, section);
    if (header >= 0) find_key(ini, header, key, &value);
    return value;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    Ini ini;
    char *found;
    int len;
    if (size <= 0) return 0;
    load(file, &ini);
    found = lookup(&ini, section, key);
    if (!found) found = (char *)(def ? def : "");
    len = (int)strlen(found);
    if (len > size - 1) len = size - 1;
    memcpy(buffer, found, len);
    buffer[len] = '\0';
    release(&ini);
    return len;
}

int GetPrivateProfileIntA(const char *section, const char *key, int def, const char *file)
{
    Ini ini;
    char *value;
    int result;
    load(file, &ini);
    value = lookup(&ini, section, key);
    result = value ? atoi(value) : def;
    release(&ini);
    return result;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    Ini ini;
    char line[4096];
    int header, at, ok;
    load(file, &ini);
    header = add_section(&ini, section);
    at = find_key(&ini, header, key, NULL);
    if (value == NULL) {
        if (at >= 0) remove_line(&ini, at);
    } else {
        snprintf(line, sizeof line, "%s=%s", key, value);
        if (at >= 0) {
            free(ini.lines[at]);
            ini.lines[at] = strdup(line);
        } else {
            insert_line(&ini, section_end(&ini, header), line);
        }
    }
    ok = save(file, &ini);
    release(&ini);
    return ok;
}

int GetPrivateProfileSectionNamesA(char *buffer, int size, const char *file)
{
    Ini ini;
    char name[1024], **names;
    int i, count = 0, result;
    load(file, &ini);
    names = malloc(sizeof(char *) * (ini.count + 1));
    for (i = 0; i < ini.count; i++)
        if (header_name(ini.lines[i], name, sizeof name)) names[count++] = strdup(name);
    result = copy_list(buffer, size, names, count);
    for (i = 0; i < count; i++) free(names[i]);
    free(names);
    release(&ini);
    return result;
}

int GetPrivateProfileSectionA(const char *section, char *buffer, int size, const char *file)
{
    Ini ini;
    char **entries;
    int i, header, end, count = 0, result;
    load(file, &ini);
    entries = malloc(sizeof(char *) * (ini.count + 1));
    header = find_section(&ini, section);
    end = header >= 0 ? section_end(&ini, header) : 0;
    for (i = header + 1; header >= 0 && i < end; i++) {
        char *t = trim(ini.lines[i]);
        if (*t) entries[count++] = t;
    }
    result = copy_list(buffer, size, entries, count);
    free(entries);
    release(&ini);
    return result;
}

/* Replaces the section's lines with the NUL-separated, double-NUL-ended entries. */
int WritePrivateProfileSectionA(const char *section, const char *entries, const char *file)
{
    Ini ini;
    int header, at, ok;
    const char *p;
    load(file, &ini);
    header = add_section(&ini, section);
    while (section_end(&ini, header) > header + 1) remove_line(&ini, header + 1);
    at = header + 1;
    for (p = entries; p && *p; p += strlen(p) + 1) insert_line(&ini, at++, p);
    ok = save(file, &ini);
    release(&ini);
    return ok;
}

/* No device contexts here: the window handle stands in for its DC. */
void *GetDC(void *hwnd)
{
    return hwnd ? hwnd : (void *)1;
}

int ReleaseDC(void *hwnd, void *hdc)
{
    return 1;
}

/* Shortens the path in place with "..." so that it fits dx pixels, keeping the file name;
 * every character counts as a fixed average width. */
#define AVERAGE_CHAR_WIDTH 6
int PathCompactPathA(void *hdc, char *path, unsigned int dx)
{
    int fit = (int)dx / AVERAGE_CHAR_WIDTH, len, keep;
    const char *name, *slash, *other;
    char *result;
    if (!path) return 0;
    slash = strrchr(path, '\\');
    other = strrchr(path, '/');
    len = (int)strlen(path);
    if (len <= fit) return 1;
    if (other && (!slash || other > slash)) slash = other;
    name = slash ? slash : path;
    result = calloc(len + 4, 1);
    keep = fit - 3 - (int)strlen(name);
    if (keep >= 0) {
        memcpy(result, path, keep);
        strcat(result, "...");
        strcat(result, name);
    } else {
        snprintf(result, len + 1, "%.*s...", fit > 3 ? fit - 3 : 0, name);
    }
    strcpy(path, result);
    free(result);
    return 1;
}
