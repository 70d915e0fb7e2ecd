/*
 * Stand-in for the tax program's EXTSCHED.DLL (..\FT\EXTSCHED.DLL), as the scheduler (MibeRex,
 * 002) calls it: a BSTR passed by reference goes in and the DLL replaces it with its answer.
 * Built as libextsched.so and mapped with <dllmap> in MibeRex.exe.config. Mono cannot marshal
 * ANSI BSTRs, so the scheduler's declarations pass BStr (UTF-16) strings; this library reads and
 * writes those. Its data are the tax program's files, found from the current directory (the tax
 * program's BELRITEC14 folder, where the scheduler runs):
 *   CF/TAXPREP      preparers, one "ID|password|scheduler access (1 yes, 0 no)" line each
 *   CF/ZIPCODES     "ZIP|city|state" lines
 *   DBF/DEMO14      the returns' demographics: "client ID|first|last|company|street|city|state|
 *                   ZIP|email|day phone|evening phone|cell phone|day ext.|evening ext.|type" lines
 *                   (type 1 individual, 2 corporation, ...)
 *   CF/APPTLTR.RTF  the appointment letter, with %1 ... %11 standing for the fields the
 *                   scheduler passes (first, last, ID, street, city, state, ZIP, phone, date and
 *                   time, from name, company)
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>

typedef uint16_t WCHAR;

/* The BSTR's text as a C string (its characters are taken as Latin-1). */
static char *from_bstr(WCHAR *b)
{
    uint32_t n = b ? ((uint32_t *)b)[-1] / 2 : 0;
    char *s = malloc(n + 1);
    for (uint32_t i = 0; i < n; i++) s[i] = b[i] < 256 ? (char)b[i] : '?';
    s[n] = 0;
    return s;
}

/* Replaces the caller's BSTR with text (the old one is the caller's to free). */
static void to_bstr(WCHAR **p, const char *text)
{
    size_t n = strlen(text);
    char *mem = malloc(4 + (n + 1) * 2);
    *(uint32_t *)mem = (uint32_t)(n * 2);
    WCHAR *w = (WCHAR *)(mem + 4);
    for (size_t i = 0; i <= n; i++) w[i] = (unsigned char)text[i];
    *p = w;
}

static FILE *open_data(const char *dir, const char *name)
{
    char path[512];
    const char *dirs[2] = { dir, NULL };
    char lower[64];
    size_t i;
    for (i = 0; dir[i] && i < sizeof lower - 1; i++) lower[i] = (char)(dir[i] | 0x20);
    lower[i] = 0;
    dirs[1] = lower;
    for (int d = 0; d < 2; d++) {
        snprintf(path, sizeof path, "%s/%s", dirs[d], name);
        FILE *f = fopen(path, "rb");
        if (f) return f;
    }
    return NULL;
}

static void chomp(char *s)
{
    size_t n = strlen(s);
    while (n && (s[n - 1] == '\n' || s[n - 1] == '\r')) s[--n] = 0;
}

/* The field'th "|" field of line (0 based) into out. */
static void field(const char *line, int index, char *out, size_t size)
{
    const char *p = line;
    for (int i = 0; i < index && p; i++) {
        p = strchr(p, '|');
        if (p) p++;
    }
    out[0] = 0;
    if (!p) return;
    size_t n = strcspn(p, "|");
    if (n >= size) n = size - 1;
    memcpy(out, p, n);
    out[n] = 0;
}

/* Finds the TAXPREP line of a preparer ID (case-insensitive). */
static int find_preparer(const char *id, char *line, size_t size)
{
    FILE *f = open_data("CF", "TAXPREP");
    char key[128];
    if (!f) return 0;
    while (fgets(line, (int)size, f)) {
        chomp(line);
        field(line, 0, key, sizeof key);
        if (key[0] && strcasecmp(key, id) == 0) { fclose(f); return 1; }
    }
    fclose(f);
    return 0;
}

/*
 * Login: "ID|password", or "ID|&%PASSEDFROM!~TAXSOFTWARE%&" when the tax program started the
 * scheduler for a preparer it had logged in. Returns 1 and replaces the string with all the
 * preparers' IDs joined by "|" (the scheduler's preparer list); 0 for a wrong ID or password;
 * -1 when the preparer has no access to the scheduler.
 */
int EXTSCHED(WCHAR **passed)
{
    char *in = from_bstr(*passed);
    char id[128], pwd[256], line[1024], key[128], stored[256], access[16];
    int result;
    field(in, 0, id, sizeof id);
    field(in, 1, pwd, sizeof pwd);
    if (!find_preparer(id, line, sizeof line)) {
        result = 0;
    } else {
        field(line, 1, stored, sizeof stored);
        field(line, 2, access, sizeof access);
        if (strcmp(pwd, "&%PASSEDFROM!~TAXSOFTWARE%&") != 0 && strcmp(pwd, stored) != 0) result = 0;
        else if (access[0] == '0') result = -1;
        else result = 1;
    }
    if (result == 1) {
        FILE *f = open_data("CF", "TAXPREP");
        size_t cap = 4096, len = 0;
        char *list = calloc(cap, 1);
        while (f && fgets(line, sizeof line, f)) {
            chomp(line);
            field(line, 0, key, sizeof key);
            if (!key[0]) continue;
            if (len + strlen(key) + 2 >= cap) list = realloc(list, cap *= 2);
            if (len) list[len++] = '|';
            strcpy(list + len, key);
            len += strlen(key);
        }
        if (f) fclose(f);
        to_bstr(passed, list);
        free(list);
    }
    free(in);
    return result;
}

/* The preparer's password for starting the tax program logged in: 1 and the password, else 0. */
int GETPASSWORD(WCHAR **user)
{
    char *in = from_bstr(*user);
    char line[1024], pwd[256];
    int found = find_preparer(in, line, sizeof line);
    if (found) {
        field(line, 1, pwd, sizeof pwd);
        to_bstr(user, pwd);
    }
    free(in);
    return found;
}

/* ZIP to "city|state"; an unknown ZIP leaves the string as it was. */
int64_t ZIPSEARCH(WCHAR **zip)
{
    char *in = from_bstr(*zip);
    char line[512], key[32], city[128], st[16], out[160];
    FILE *f = open_data("CF", "ZIPCODES");
    int64_t found = 0;
    while (f && fgets(line, sizeof line, f)) {
        chomp(line);
        field(line, 0, key, sizeof key);
        if (strcmp(key, in) == 0) {
            field(line, 1, city, sizeof city);
            field(line, 2, st, sizeof st);
            snprintf(out, sizeof out, "%s|%s", city, st);
            to_bstr(zip, out);
            found = 1;
            break;
        }
    }
    if (f) fclose(f);
    free(in);
    return found;
}

/* A client's demographics from the tax return: 1 and the fields after the ID, else 0 and no string. */
int32_t READDEMO(WCHAR **id, int32_t len)
{
    char *in = from_bstr(*id);
    char line[2048], key[32];
    FILE *f = open_data("DBF", "DEMO14");
    int32_t found = 0;
    (void)len;
    while (f && fgets(line, sizeof line, f)) {
        chomp(line);
        field(line, 0, key, sizeof key);
        if (strcmp(key, in) == 0) {
            to_bstr(id, strchr(line, '|') + 1);
            found = 1;
            break;
        }
    }
    if (!found) *id = NULL;
    if (f) fclose(f);
    free(in);
    return found;
}

/* The appointment letter (RTF) filled with the passed fields: 1 and the letter, else 0. */
int64_t GETEMAILLETTER(WCHAR **passed)
{
    char *in = from_bstr(*passed);
    FILE *f = open_data("CF", "APPTLTR.RTF");
    if (!f) { free(in); return 0; }
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *tpl = calloc(size + 1, 1);
    fread(tpl, 1, size, f);
    fclose(f);
    size_t cap = size + strlen(in) * 2 + 64, len = 0;
    char *out = calloc(cap, 1), value[512];
    for (char *p = tpl; *p; p++) {
        if (*p == '%' && p[1] >= '1' && p[1] <= '9') {
            int n = p[1] - '0';
            if (p[2] >= '0' && p[2] <= '9' && n * 10 + (p[2] - '0') <= 11) { n = n * 10 + (p[2] - '0'); p++; }
            p++;
            field(in, n - 1, value, sizeof value);
            size_t vl = strlen(value);
            if (len + vl + 1 >= cap) out = realloc(out, cap = (cap + vl) * 2);
            memcpy(out + len, value, vl);
            len += vl;
        } else {
            if (len + 2 >= cap) out = realloc(out, cap *= 2);
            out[len++] = *p;
        }
    }
    out[len] = 0;
    to_bstr(passed, out);
    free(out);
    free(tpl);
    free(in);
    return 1;
}
