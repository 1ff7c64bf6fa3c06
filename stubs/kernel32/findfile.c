/* Stand-in for the two kernel32 calls SYTEBEX makes (FindFirstFile, FindClose), for Mono on Linux.
 * Mono marshals the CharSet.Auto strings as UTF-8 here. The mask may carry backslashes, as the
 * host's Windows paths do; names are matched without regard to case, as on Windows. */
#define _GNU_SOURCE
#include <dirent.h>
#include <fnmatch.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define MAX_PATH 260
#define INVALID_HANDLE_VALUE ((intptr_t)-1)

typedef struct {
    uint32_t fileAttributes;
    uint32_t creationTime[2], lastAccessTime[2], lastWriteTime[2];
    uint32_t nFileSizeHigh, nFileSizeLow, dwReserved0, dwReserved1;
    char fileName[MAX_PATH];
    char alternateFileName[14];
} FindData;

/* Opens a search on "folder\mask" and puts the first match's bare name into fd. The handle is the
 * open folder, to be given back to FindClose. */
intptr_t FindFirstFile(const char *mask, FindData *fd)
{
    char path[4096];
    strncpy(path, mask, sizeof path - 1);
    path[sizeof path - 1] = 0;
    for (char *p = path; *p; p++)
        if (*p == '\\') *p = '/';
    char *slash = strrchr(path, '/');
    const char *pattern = slash ? slash + 1 : path;
    const char *folder = slash ? (slash == path ? "/" : path) : ".";
    if (slash && slash != path) *slash = 0;

    fd->fileName[0] = 0;
    DIR *dir = opendir(folder);
    if (!dir) return INVALID_HANDLE_VALUE;
    struct dirent *entry;
    while ((entry = readdir(dir)) != NULL) {
        if (fnmatch(pattern, entry->d_name, FNM_CASEFOLD | FNM_PERIOD) == 0) {
            strncpy(fd->fileName, entry->d_name, MAX_PATH - 1);
            fd->fileName[MAX_PATH - 1] = 0;
            fd->fileAttributes = entry->d_type == DT_DIR ? 0x10 : 0x80;
            return (intptr_t)dir;
        }
    }
    closedir(dir);
    return INVALID_HANDLE_VALUE;
}

int FindClose(intptr_t handle)
{
    if (handle == INVALID_HANDLE_VALUE || handle == 0) return 0;
    return closedir((DIR *)handle) == 0;
}
