/*
 * Stand-in for the Windows DLLs that SharedCode declares (kernel32.dll, shell32.dll, user32.dll),
 * so that the library runs under Mono on Linux. SharedCode.dll.config maps them to this library.
 *   GetPrivateProfileStringA, WritePrivateProfileStringA, GetPrivateProfileSectionA: real INI
 *     file reading and writing, with the Windows results that IniFile relies on.
 *   SetProcessWorkingSetSize: answers success; Linux trims memory by itself.
 *   ExtractIconEx: there are no icon resources here, so it hands out blank icons
 *     (32x32 large, 16x16 small) as libgdiplus bitmaps, which Mono's Icon.FromHandle takes.
 *   DestroyIcon: frees such a bitmap.
 */
#include <ctype.h>
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* The whole file as lines; the path's backslashes are taken as separators. */
typedef struct { char **lines; int count; } IniLines;

static char *unix_path(const char *path)
{
    char *p = strdup(path ? path : ""), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static IniLines read_lines(const char *path)
{
    IniLines ini = { NULL, 0 };
    char *name = unix_path(path), line[4096];
    FILE *f = fopen(name, "r");
    free(name);
    if (!f) return ini;
    while (fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        ini.lines = realloc(ini.lines, (ini.count + 1) * sizeof(char *));
        ini.lines[ini.count++] = strdup(line);
    }
    fclose(f);
    return ini;
}

static void free_lines(IniLines *ini)
{
    for (int i = 0; i < ini->count; i++) free(ini->lines[i]);
    free(ini->lines);
}

/* Trims the spaces around text in place and returns its start. */
static char *trim(char *text)
{
    char *end = text + strlen(text);
    while (isspace((unsigned char)*text)) text++;
    while (end > text && isspace((unsigned char)end[-1])) *--end = 0;
    return text;
}

/* The section's name when the line is a header such as "[name]", else NULL. */
static char *section_of(char *line, char *name)
{
    char *text = trim(strcpy(name, line)), *close;
    if (*text != '[' || !(close = strchr(text, ']'))) return NULL;
    *close = 0;
    return trim(text + 1);
}

/* Splits "key=value" into its trimmed parts; NULL for a line that holds no key. */
static char *key_of(const char *line, char *copy, char **value)
{
    char *equals;
    strcpy(copy, line);
    if (!(equals = strchr(copy, '=')) || *trim(copy) == ';') return NULL;
    *equals = 0;
    *value = trim(equals + 1);
    return trim(copy);
}

/* Index of the header line of section, or -1. */
static int find_section(IniLines *ini, const char *section)
{
    char name[4096], *found;
    for (int i = 0; i < ini->count; i++)
        if ((found = section_of(ini->lines[i], name)) && !strcasecmp(found, section)) return i;
    return -1;
}

/* Index of the key's line in the section that starts at header, or -1; *end is past its last entry. */
static int find_key(IniLines *ini, int header, const char *key, int *end)
{
    char copy[4096], *value, *found;
    int i, result = -1;
    *end = header + 1;
    for (i = header + 1; i < ini->count && !section_of(ini->lines[i], copy); i++) {
        if (*trim(strcpy(copy, ini->lines[i]))) *end = i + 1;
        if (result < 0 && (found = key_of(ini->lines[i], copy, &value)) && !strcasecmp(found, key)) result = i;
    }
    return result;
}

/* Copies text into a buffer of size bytes and returns the characters copied, without the null. */
static int copy_out(char *buffer, int size, const char *text)
{
    int length = strlen(text);
    if (size <= 0) return 0;
    if (length > size - 1) length = size - 1;
    memcpy(buffer, text, length);
    buffer[length] = 0;
    return length;
}

/* Appends item and its null to a list ending in a double null; stops when the buffer is full. */
static int add_to_list(char *buffer, int size, int used, const char *item)
{
    int length = strlen(item);
    if (used + length + 2 > size) return used;
    memcpy(buffer + used, item, length + 1);
    used += length + 1;
    buffer[used] = 0;
    return used;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *defaultValue,
                             char *buffer, int size, const char *path)
{
    IniLines ini = read_lines(path);
    char copy[4096], *found, *value;
    int i, end, header, result = -1;
    if (size > 1) buffer[0] = buffer[1] = 0;
    if (!section) {
        /* No section: the names of all sections. */
        for (i = 0, result = 0; i < ini.count; i++)
            if ((found = section_of(ini.lines[i], copy))) result = add_to_list(buffer, size, result, found);
    } else if ((header = find_section(&ini, section)) >= 0) {
        if (!key) {
            /* No key: the names of all keys in the section. */
            find_key(&ini, header, "", &end);
            for (i = header + 1, result = 0; i < end; i++)
                if ((found = key_of(ini.lines[i], copy, &value))) result = add_to_list(buffer, size, result, found);
        } else if ((i = find_key(&ini, header, key, &end)) >= 0) {
            key_of(ini.lines[i], copy, &value);
            result = copy_out(buffer, size, value);
        }
    }
    if (result < 0) {
        strncpy(copy, defaultValue ? defaultValue : "", sizeof copy - 1);
        copy[sizeof copy - 1] = 0;
        result = copy_out(buffer, size, trim(copy));
    }
    free_lines(&ini);
    return result;
}

int GetPrivateProfileSectionA(const char *section, char *buffer, int size, const char *path)
{
    IniLines ini = read_lines(path);
    char copy[4096], entry[8192], *found, *value;
    int i, end, header, result = 0;
    if (size > 1) buffer[0] = buffer[1] = 0;
    if (section && (header = find_section(&ini, section)) >= 0) {
        find_key(&ini, header, "", &end);
        for (i = header + 1; i < end; i++)
            if ((found = key_of(ini.lines[i], copy, &value))) {
                snprintf(entry, sizeof entry, "%s=%s", found, value);
                result = add_to_list(buffer, size, result, entry);
            }
    }
    free_lines(&ini);
    return result;
}

/* Sets key to value in section, creating the file and section as needed. A NULL value removes
 * the key and a NULL key the whole section. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *path)
{
    IniLines ini;
    char *name, *line, copy[4096];
    int i, end, header, at, removeFrom = -1, removeTo = -1;
    FILE *f;
    if (!section) return 0;
    ini = read_lines(path);
    header = find_section(&ini, section);
    line = malloc(strlen(section) + (key ? strlen(key) : 0) + (value ? strlen(value) : 0) + 4);
    if (header < 0) {
        /* A new section goes at the end of the file. */
        if (key && value) {
            ini.lines = realloc(ini.lines, (ini.count + 1) * sizeof(char *));
            sprintf(line, "[%s]", section);
            ini.lines[ini.count++] = strdup(line);
            header = ini.count - 1;
        }
    }
    if (header >= 0) {
        at = find_key(&ini, header, key ? key : "", &end);
        if (!key) {
            removeFrom = header;
            for (removeTo = header + 1; removeTo < ini.count && !section_of(ini.lines[removeTo], copy); removeTo++);
        } else if (!value) {
            if (at >= 0) removeFrom = at, removeTo = at + 1;
        } else {
            sprintf(line, "%s=%s", key, value);
            if (at >= 0) {
                free(ini.lines[at]);
                ini.lines[at] = strdup(line);
            } else {
                /* A new key goes after the section's last entry. */
                ini.lines = realloc(ini.lines, (ini.count + 1) * sizeof(char *));
                memmove(ini.lines + end + 1, ini.lines + end, (ini.count - end) * sizeof(char *));
                ini.lines[end] = strdup(line);
                ini.count++;
            }
        }
    }
    free(line);
    name = unix_path(path);
    f = fopen(name, "w");
    free(name);
    if (f) {
        for (i = 0; i < ini.count; i++)
            if (i < removeFrom || i >= removeTo) fprintf(f, "%s\n", ini.lines[i]);
        fclose(f);
    }
    free_lines(&ini);
    return f != NULL;
}

int SetProcessWorkingSetSize(void *process, int minimumSize, int maximumSize)
{
    return 1;
}

typedef struct { unsigned int version; void *callback; int noThread; int noCodecs; } GdiplusStartupInput;

/* A blank icon of the given size: under Mono an icon handle is a libgdiplus bitmap. */
static void *blank_icon(int size)
{
    static void *gdiplus;
    static int (*createBitmap)(int, int, int, int, void *, void **);
    static unsigned long token;
    void *bitmap = NULL;
    if (!gdiplus) {
        int (*startup)(unsigned long *, const GdiplusStartupInput *, void *);
        GdiplusStartupInput input = { 1, NULL, 0, 0 };
        if (!(gdiplus = dlopen("libgdiplus.so.0", RTLD_LAZY))) return NULL;
        startup = (int (*)(unsigned long *, const GdiplusStartupInput *, void *))dlsym(gdiplus, "GdiplusStartup");
        createBitmap = (int (*)(int, int, int, int, void *, void **))dlsym(gdiplus, "GdipCreateBitmapFromScan0");
        startup(&token, &input, NULL);
    }
    createBitmap(size, size, 0, 0x26200A /* PixelFormat32bppARGB */, NULL, &bitmap);
    return bitmap;
}

int ExtractIconEx(const void *file, int index, void **large, void **small, int count)
{
    if (count <= 0) return 0;
    if (large) large[0] = blank_icon(32);
    if (small) small[0] = blank_icon(16);
    return 1;
}

int ExtractIconExA(const void *file, int index, void **large, void **small, int count)
{
    return ExtractIconEx(file, index, large, small, count);
}

int ExtractIconExW(const void *file, int index, void **large, void **small, int count)
{
    return ExtractIconEx(file, index, large, small, count);
}

int DestroyIcon(void *icon)
{
    static int (*disposeImage)(void *);
    if (!disposeImage) disposeImage = (int (*)(void *))dlsym(dlopen("libgdiplus.so.0", RTLD_LAZY), "GdipDisposeImage");
    return icon && disposeImage(icon) == 0;
}
