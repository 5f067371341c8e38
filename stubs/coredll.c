/* Stand-in for coredll.dll, the Windows CE system library that the program's Declare statements
 * name: built as libcoredll.so beside the program, which finds it through the dllmap entries of
 * its .config file. The device's speaker is a stand-in too: PlaySound writes the name of the file
 * it was asked to play to standard error. */
#include <stdio.h>
#include <time.h>
#include <unistd.h>

/* Milliseconds from a monotonic clock, as the device's milliseconds since start. */
int GetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (int)(t.tv_sec * 1000 + t.tv_nsec / 1000000);
}

/* Returns whether the file exists, with its backslashes read as slashes. Mono passes the ByVal
 * String of a Declare as a byte string (UTF-8) whatever the Declare's character set. */
int PlaySound(const char *name, void *module, int flags)
{
    char path[4096];
    int i;
    (void)module;
    (void)flags;
    if (name == NULL)
        return 0;
    for (i = 0; name[i] != '\0' && i < (int)sizeof path - 1; i++)
        path[i] = name[i] == '\\' ? '/' : name[i];
    path[i] = '\0';
    fprintf(stderr, "PlaySound: %s\n", name);
    fflush(stderr);
    return access(path, F_OK) == 0;
}
