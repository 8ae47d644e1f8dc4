/*
 * Stand-in for the KERNEL32 profile API that the three programs call, for running them under Mono
 * on Linux: GetPrivateProfileString, GetPrivateProfileInt and WritePrivateProfileString over plain
 * ini files. (user32's SendMessage needs none here: Mono sends user32.dll to its own
 * libMonoSupportW, whose SendMessage only prints the call.)
 * Mono passes strings as UTF-8. File names arrive as Windows paths; they are mapped the way
 * MONO_IOMAP=all maps the managed code's paths: backslashes become slashes and each part of the
 * path that is not found as written is matched without regard to case.
 * Built into bin/libwinapi.so and loaded with LD_PRELOAD (see README.md).
 */
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

static void map_path(const char *in, char *out, size_t size)
{
    char path[4096], *part, *save = NULL;
    struct stat st;
    snprintf(path, sizeof path, "%s", in);
    for (char *c = path; *c; c++)
        if (*c == '\\') *c = '/';
    snprintf(out, size, "%s", path[0] == '/' ? "" : ".");
    for (part = strtok_r(path, "/", &save); part; part = strtok_r(NULL, "/", &save)) {
        size_t len = strlen(out);
        snprintf(out + len, size - len, "/%s", part);
        if (stat(out, &st) == 0) continue;
        out[len] = '\0';
        DIR *dir = opendir(len ? out : "/");
        struct dirent *e;
        while (dir && (e = readdir(dir)) && strcasecmp(e->d_name, part) != 0) {}
        snprintf(out + len, size - len, "/%s", dir && e ? e->d_name : part);
        if (dir) closedir(dir);
    }
}

/* Maps file into path (4096 bytes) and returns what it holds, or NULL where it can't be read. */
static char *read_file(const char *file, char *path)
{
    map_path(file, path, 4096);
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *text = malloc(n + 1);
    text[fread(text, 1, n, f)] = '\0';
    fclose(f);
    return text;
}

/* The trimmed span [*start, *end) of the line at p; returns the start of the next line. */
static char *next_line(char *p, char **start, char **end)
{
    char *eol = p + strcspn(p, "\n");
    *start = p;
    *end = eol;
    while (*start < *end && isspace((unsigned char)**start)) (*start)++;
    while (*end > *start && isspace((unsigned char)(*end)[-1])) (*end)--;
    return *eol ? eol + 1 : eol;
}

static int same(const char *a, const char *b, size_t blen)
{
    return strlen(a) == blen && strncasecmp(a, b, blen) == 0;
}

/*
 * Finds key in [section]. Sets *value and *vlen to the trimmed value and *line and *next to the
 * key's line, or, where the key is absent, *line and *next to where a new key line goes (the end
 * of the section's last line that is not blank, or NULL where there is no such section).
 */
static int find_key(char *text, const char *section, const char *key,
                    char **value, size_t *vlen, char **line, char **next)
{
    char *p = text, *s, *e;
    int in = 0;
    *line = *next = NULL;
    while (*p) {
        char *here = p;
        p = next_line(p, &s, &e);
        if (s < e && *s == '[' && e[-1] == ']') {
            in = same(section, s + 1, e - s - 2);
            if (in) *line = *next = p;
        } else if (in && s < e) {
            char *eq = memchr(s, '=', e - s), *k = eq;
            *line = *next = p;
            if (!eq) continue;
            while (k > s && isspace((unsigned char)k[-1])) k--;
            if (!same(key, s, k - s)) continue;
            for (eq++; eq < e && isspace((unsigned char)*eq); eq++) {}
            *value = eq;
            *vlen = e - eq;
            *line = here;
            return 1;
        }
    }
    return 0;
}

int GetPrivateProfileString(const char *section, const char *key, const char *deflt,
                            char *buffer, int size, const char *file)
{
    char path[4096], *text = read_file(file, path), *value, *line, *next;
    size_t len;
    if (size <= 0) { free(text); return 0; }
    if (!text || !find_key(text, section, key, &value, &len, &line, &next)) {
        value = (char *)(deflt ? deflt : "");
        len = strlen(value);
    }
    if (len > (size_t)size - 1) {
        len = size - 1;
        while (len > 0 && ((unsigned char)value[len] & 0xC0) == 0x80) len--;
    }
    memcpy(buffer, value, len);
    buffer[len] = '\0';
    free(text);
    return (int)len;
}

int GetPrivateProfileInt(const char *section, const char *key, int deflt, const char *file)
{
    char path[4096], *text = read_file(file, path), *value, *line, *next;
    size_t len;
    int result = deflt;
    if (text && find_key(text, section, key, &value, &len, &line, &next))
        result = (int)strtol(value, NULL, 10);
    free(text);
    return result;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
    char path[4096], *text = read_file(file, path), *old, *line, *next;
    size_t len;
    if (!text) text = calloc(1, 1);
    int found = find_key(text, section, key, &old, &len, &line, &next);
    FILE *f = fopen(path, "wb");
    if (!f) { free(text); return 0; }
    if (!line) {
        /* A new section goes at the end, on a line of its own. */
        size_t n = strlen(text);
        fputs(text, f);
        if (n && text[n - 1] != '\n') fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    } else {
        fwrite(text, 1, line - text, f);
        if (!found && line > text && line[-1] != '\n') fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(next, f);
    }
    int ok = fclose(f) == 0;
    free(text);
    return ok;
}
