/* Stand-in for the Windows DLL functions that norriNix calls (kernel32: GetPrivateProfileString,
 * WritePrivateProfileString, LoadLibrary; user32: SetParent, MoveWindow, GetWindowRect,
 * SendMessage; shell32: SHGetKnownFolderPath). Mono maps those DLL names here through
 * norriNix.dll.config. Strings arrive as UTF-8; backslashes in paths are read as slashes. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *p)
{
    char *s = strdup(p), *c;
    for (c = s; *c; c++) if (*c == '\\') *c = '/';
    return s;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Reads the whole file into lines; returns the count, or -1 when it can't be opened. */
static int read_lines(const char *file, char ***out)
{
    FILE *f = fopen(file, "rb");
    char buf[4096];
    int n = 0, cap = 16;
    char **v;
    if (!f) return -1;
    v = malloc(cap * sizeof *v);
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        if (n == cap) v = realloc(v, (cap *= 2) * sizeof *v);
        v[n++] = strdup(buf);
    }
    fclose(f);
    *out = v;
    return n;
}

static void free_lines(char **v, int n)
{
    while (n > 0) free(v[--n]);
    free(v);
}

/* 1 when line is "[section]" (any case), 0 when another section header, -1 when no header. */
static int section_is(const char *line, const char *section)
{
    char tmp[4096], *t, *e;
    snprintf(tmp, sizeof tmp, "%s", line);
    t = trim(tmp);
    if (*t != '[' || !(e = strchr(t, ']'))) return -1;
    *e = 0;
    return strcasecmp(trim(t + 1), section) == 0;
}

/* When line is "key=value" for key (any case), returns a pointer to the trimmed value in tmp. */
static char *key_value(const char *line, const char *key, char *tmp, size_t size)
{
    char *eq;
    snprintf(tmp, size, "%s", line);
    if (!(eq = strchr(tmp, '='))) return NULL;
    *eq = 0;
    if (strcasecmp(trim(tmp), key) != 0) return NULL;
    return trim(eq + 1);
}

int GetPrivateProfileString(const char *app, const char *key, const char *def, char *ret,
                            int size, const char *file)
{
    char **lines, tmp[4096], *path;
    const char *found = def ? def : "";
    int n = -1, i, in = 0, len;
    if (!ret || size <= 0) return 0;
    if (app && key && file) {
        path = unix_path(file);
        n = read_lines(path, &lines);
        free(path);
    }
    for (i = 0; i < n; i++) {
        int s = section_is(lines[i], app);
        char *v;
        if (s >= 0) { in = s; continue; }
        if (in && (v = key_value(lines[i], key, tmp, sizeof tmp))) {
            size_t l = strlen(v);
            if (l >= 2 && (v[0] == '"' || v[0] == '\'') && v[l - 1] == v[0]) { v[l - 1] = 0; v++; }
            found = v;
            break;
        }
    }
    len = (int)strlen(found);
    if (len > size - 1) len = size - 1;
    memcpy(ret, found, len);
    ret[len] = 0;
    if (n >= 0) free_lines(lines, n);
    return len;
}

/* Sets key to value in section (a NULL value removes the key), creating what is missing. */
int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{
    char **lines = NULL, tmp[4096], *path;
    int n, i, in = 0, end = -1, hit = -1, have = 0;
    FILE *f;
    if (!app || !key || !file) return 0;
    path = unix_path(file);
    n = read_lines(path, &lines);
    if (n < 0) n = 0;
    for (i = 0; i < n; i++) {
        int s = section_is(lines[i], app);
        if (s >= 0) {
            if (in) break;
            in = s;
            if (s) have = 1;
            end = i + 1;
            continue;
        }
        if (in && key_value(lines[i], key, tmp, sizeof tmp)) { hit = i; break; }
        if (in && *trim(strcpy(tmp, lines[i]))) end = i + 1;
    }
    if (!(f = fopen(path, "wb"))) { free(path); if (lines) free_lines(lines, n); return 0; }
    for (i = 0; i < n; i++) {
        if (i == hit) {
            if (value) fprintf(f, "%s=%s\r\n", key, value);
            continue;
        }
        fprintf(f, "%s\r\n", lines[i]);
        if (hit < 0 && have && i + 1 == end && value) fprintf(f, "%s=%s\r\n", key, value);
    }
    if (!have && value) fprintf(f, "[%s]\r\n%s=%s\r\n", app, key, value);
    fclose(f);
    free(path);
    if (lines) free_lines(lines, n);
    return 1;
}

void *LoadLibrary(const char *name)
{
    void *h;
    char *path;
    if (!name) return NULL;
    path = unix_path(name);
    h = dlopen(path, RTLD_NOW);
    free(path);
    return h;
}

/* There are no Win32 windows here: each call reports failure and changes nothing. */
intptr_t SetParent(intptr_t child, intptr_t parent) { (void)child; (void)parent; return 0; }
int MoveWindow(int hwnd, int x, int y, int w, int h, int repaint)
{
    (void)hwnd; (void)x; (void)y; (void)w; (void)h; (void)repaint;
    return 0;
}
int GetWindowRect(intptr_t hwnd, int *rect) { (void)hwnd; (void)rect; return 0; }
int SendMessage(int hwnd, unsigned msg, int wparam, int lparam)
{
    (void)hwnd; (void)msg; (void)wparam; (void)lparam;
    return 0;
}

typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;

/* Documents and Downloads, answered from the user's XDG folders (or ~/Documents, ~/Downloads). */
int SHGetKnownFolderPath(GUID id, unsigned flags, void *token, char **path)
{
    const char *var, *name, *home = getenv("HOME"), *xdg;
    char line[4096], file[4096], *v;
    FILE *f;
    (void)flags; (void)token;
    if (id.d1 == 0xFDD39AD0 && id.d2 == 0x238F && id.d3 == 0x46AF) { var = "XDG_DOCUMENTS_DIR"; name = "Documents"; }
    else if (id.d1 == 0x374DE290 && id.d2 == 0x123F && id.d3 == 0x4565) { var = "XDG_DOWNLOAD_DIR"; name = "Downloads"; }
    else return (int)0x80070002; /* HRESULT for file not found */
    if (!home) home = "";
    snprintf(file, sizeof file, "%s/%s", home, name);
    xdg = getenv("XDG_CONFIG_HOME");
    snprintf(line, sizeof line, xdg ? "%s/user-dirs.dirs" : "%s/.config/user-dirs.dirs", xdg ? xdg : home);
    if ((f = fopen(line, "r"))) {
        while (fgets(line, sizeof line, f))
            if (!strncmp(line, var, strlen(var)) && (v = strchr(line, '"'))) {
                v++;
                v[strcspn(v, "\"")] = 0;
                if (!strncmp(v, "$HOME", 5)) snprintf(file, sizeof file, "%s%s", home, v + 5);
                else snprintf(file, sizeof file, "%s", v);
            }
        fclose(f);
    }
    *path = strdup(file);
    return 0;
}
