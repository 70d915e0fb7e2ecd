/* Stand-in for the native EDMMGR.DLL, which maps a client's 9-digit ID to the client's archive
 * folder. Programs reach it through a Mono <dllmap> in their .config. The map is the plain file
 * EDMMGR.MAP beside this library (the program's folder), one "ID=folder" line a client; an ID
 * with no line gets "No Path", as the callers expect. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <libgen.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* Mono frees a returned string with free(), so the answer is always malloc'ed. */
char *EDMMGR(const char *idNum)
{
    Dl_info info;
    char dir[4096], line[4096], *found = NULL;
    if (!dladdr((void *)EDMMGR, &info)) return strdup("No Path");
    snprintf(dir, sizeof dir, "%s", info.dli_fname);
    snprintf(line, sizeof line, "%s/EDMMGR.MAP", dirname(dir));
    FILE *map = fopen(line, "r");
    if (map) {
        while (!found && fgets(line, sizeof line, map)) {
            char *eq = strchr(line, '=');
            if (!eq) continue;
            *eq = '\0';
            line[strcspn(line, " \t")] = '\0';
            if (strcmp(line, idNum) == 0) {
                eq[1 + strcspn(eq + 1, "\r\n")] = '\0';
                found = strdup(eq + 1);
            }
        }
        fclose(map);
    }
    return found ? found : strdup("No Path");
}
