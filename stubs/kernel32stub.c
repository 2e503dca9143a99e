/* Stand-in for the one kernel32.dll function the plug-in calls (GetShortPathNameA).
   On this file system a path has no 8.3 form: the short form is the path itself, with "\" written as "/". */
#include <string.h>
#include <unistd.h>

int GetShortPathNameA(const char *longPath, char *shortPath, unsigned int bufferLength)
{
    char path[4096];
    size_t i, n = strlen(longPath);
    if (n >= sizeof(path)) return 0;
    for (i = 0; i <= n; i++) path[i] = longPath[i] == '\\' ? '/' : longPath[i];
    if (access(path, F_OK) != 0) return 0;
    if (n >= bufferLength) return (int)n + 1;
    memcpy(shortPath, path, n + 1);
    return (int)n;
}
