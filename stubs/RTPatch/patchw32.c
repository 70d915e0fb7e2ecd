/* Stand-in for the RTPatch apply DLL (patchw32.dll, RTPatchApply32@12) that the patch manager
 * (003 UnvPtchM, built as PTCHMGR2.EXE) calls, mapped with <dllmap>/<dllentry> in PTCHMGR2.EXE.config.
 * It applies a patch file in a plain format of its own, the one the update server stand-in
 * (stubs/Services/UpdateServer.cs) serves:
 *     RTPATCH-STANDIN 1\n
 *     FILE <name>\t<length>\n<length bytes of the file's new contents>   (repeated)
 * Each named file in the target folder is replaced by its new contents.
 * Command line: [-options] <target folder> <patch file>. Returns 0 when applied, else the RTPatch
 * error numbers the caller tells apart: 4 folder missing, 6 patch file missing, 7 corrupt patch,
 * 19 a file could not be written. The callback gets 7 (the file being patched) for each file.
 * Also here: the three kernel32 calls that callback makes (lstrlenA, lstrcpyA, RtlMoveMemory). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

typedef void *(*rtp_callback)(int id, void *lparam);

int lstrlenA(const char *s) { return s ? (int)strlen(s) : 0; }
char *lstrcpyA(char *dest, const char *src) { return strcpy(dest, src); }
void RtlMoveMemory(void *dest, const void *src, size_t n) { memmove(dest, src, n); }

static int is_dir(const char *p) { struct stat st; return stat(p, &st) == 0 && S_ISDIR(st.st_mode); }
static int is_file(const char *p) { struct stat st; return stat(p, &st) == 0 && S_ISREG(st.st_mode); }

int RTPatchApply32(const char *cmdline, rtp_callback callback, int waitflag)
{
    const char *rest = cmdline;
    char dir[4096] = "", patch[4096] = "";
    (void)waitflag;
    /* options first */
    while (*rest == ' ' || *rest == '-') {
        if (*rest == '-') while (*rest && *rest != ' ') rest++;
        else rest++;
    }
    /* then "<folder> <patch file>": the split whose patch file exists (names may hold spaces) */
    for (const char *sp = strchr(rest, ' '); sp; sp = strchr(sp + 1, ' ')) {
        size_t n = (size_t)(sp - rest);
        if (n >= sizeof dir || strlen(sp + 1) >= sizeof patch) break;
        memcpy(dir, rest, n); dir[n] = 0;
        strcpy(patch, sp + 1);
        if (is_file(patch)) break;
    }
    if (!is_dir(dir)) return 4;
    FILE *in = fopen(patch, "rb");
    if (!in) return 6;
    char line[4096];
    if (!fgets(line, sizeof line, in) || strcmp(line, "RTPATCH-STANDIN 1\n") != 0) { fclose(in); return 7; }
    int rc = 0;
    while (rc == 0 && fgets(line, sizeof line, in)) {
        char *tab = strrchr(line, '\t');
        if (strncmp(line, "FILE ", 5) != 0 || !tab) { rc = 7; break; }
        *tab = 0;
        long len = strtol(tab + 1, NULL, 10);
        const char *name = line + 5;
        if (len < 0 || strchr(name, '/') || strstr(name, "..")) { rc = 7; break; }
        char *bytes = malloc(len ? (size_t)len : 1);
        if (!bytes) { rc = 29; break; }
        if (fread(bytes, 1, (size_t)len, in) != (size_t)len) { free(bytes); rc = 7; break; }
        if (callback) callback(7, (void *)name);
        char target[8192];
        snprintf(target, sizeof target, "%s/%s", dir, name);
        FILE *out = fopen(target, "wb");
        if (!out || fwrite(bytes, 1, (size_t)len, out) != (size_t)len) rc = 19;
        if (out && fclose(out) != 0) rc = 19;
        free(bytes);
    }
    fclose(in);
    return rc;
}
