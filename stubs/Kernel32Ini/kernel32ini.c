/* Stand-in for the INI calls of Windows' kernel32 (GetPrivateProfileString and
 * WritePrivateProfileString), reading and writing real INI files. Programs reach it through a
 * Mono <dllmap dll="kernel32"> in their .config. Under Mono a Declare Auto or Ansi string is
 * UTF-8, so one export serves both the plain and the "A" names. As kernel32 does, it takes
 * Windows paths: a '\' in the file name is a folder separator; section and key names match
 * without regard to case. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *name)
{
    char *p = strdup(name), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = '\0';
    return s;
}

/* Reads the whole file; returns NULL when it cannot be read. */
static char *slurp(const char *path)
{
    FILE *f = fopen(path, "rb");
    long n;
    char *buf;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = malloc(n + 1);
    n = (long)fread(buf, 1, n, f);
    buf[n] = '\0';
    fclose(f);
    return buf;
}

int GetPrivateProfileString(const char *section, const char *key, const char *deflt,
                            char *out, int size, const char *file)
{
    char *path = unix_path(file), *text = slurp(path), *line, *save = NULL;
    const char *value = deflt ? deflt : "";
    int insec = 0, n;
    char *copy = NULL;
    free(path);
    if (text) {
        for (line = strtok_r(text, "\r\n", &save); line; line = strtok_r(NULL, "\r\n", &save)) {
            char *t = trim(line), *eq;
            if (*t == '[') {
                char *end = strchr(t, ']');
                if (end) *end = '\0';
                insec = strcasecmp(trim(t + 1), section) == 0;
            } else if (insec && (eq = strchr(t, '=')) != NULL) {
                *eq = '\0';
                if (strcasecmp(trim(t), key) == 0) {
                    copy = strdup(trim(eq + 1));
                    break;
                }
            }
        }
        free(text);
    }
    if (copy) value = copy;
    n = (int)strlen(value);
    if (size <= 0) n = 0;
    else if (n > size - 1) n = size - 1;
    if (size > 0) {
        memcpy(out, value, n);
        out[n] = '\0';
    }
    free(copy);
    return n;
}

long WritePrivateProfileString(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *path = unix_path(file), *text = slurp(path), *line, *save = NULL;
    FILE *f;
    int insec = 0, done = 0, seen = 0;
    if (!text) text = strdup("");
    f = fopen(path, "wb");
    free(path);
    if (!f) {
        free(text);
        return 0;
    }
    for (line = strtok_r(text, "\r\n", &save); line; line = strtok_r(NULL, "\r\n", &save)) {
        char probe[4096], *t, *eq;
        snprintf(probe, sizeof probe, "%s", line);
        t = trim(probe);
        if (*t == '[') {
            char *end = strchr(t, ']');
            if (insec && !done) {
                fprintf(f, "%s=%s\r\n", key, value);
                done = 1;
            }
            if (end) *end = '\0';
            insec = strcasecmp(trim(t + 1), section) == 0;
            seen |= insec;
        } else if (insec && !done && (eq = strchr(t, '=')) != NULL) {
            *eq = '\0';
            if (strcasecmp(trim(t), key) == 0) {
                fprintf(f, "%s=%s\r\n", key, value);
                done = 1;
                continue;
            }
        }
        fprintf(f, "%s\r\n", line);
    }
    if (!done) {
        if (!seen) fprintf(f, "[%s]\r\n", section);
        fprintf(f, "%s=%s\r\n", key, value);
    }
    fclose(f);
    free(text);
    return 1;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *deflt,
                             char *out, int size, const char *file)
{
    return GetPrivateProfileString(section, key, deflt, out, size, file);
}

long WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                                const char *file)
{
    return WritePrivateProfileString(section, key, value, file);
}
