/* Stand-in for the one kernel32 entry that Shredder1 declares, DeleteFileW, built as
   libkernel32.so for Mono to load in place of the Windows DLL. Mono hands a Declare's string
   over as UTF-8 whatever its character set, so the path arrives here as UTF-8. Deletes the named
   file, reading "\" as "/"; returns nonzero on success and 0 on failure, as the Windows call does. */
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

int DeleteFileW(const char *name)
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
