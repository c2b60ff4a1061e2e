/* Stand-in for the one kernel32 entry that Shredder1 declares, DeleteFileA, built as
   libkernel32.so for Mono to load in place of the Windows DLL. Deletes the named file, reading
   "\" as "/"; returns nonzero on success and 0 on failure, as the Windows call does. */
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

int DeleteFileA(const char *name)
{
    char *path = strdup(name);
    int ok;
    if (path == NULL)
        return 0;
    for (char *p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    ok = unlink(path) == 0;
    free(path);
    return ok;
}
