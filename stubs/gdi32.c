/* A stand-in for the two calls of Windows' gdi32 that the custom action declares. Each takes
   the font file's Windows path and answers 1 where that file can be read, 0 where not. */
#include <stdio.h>
#include <string.h>

static long readable(const char *name)
{
    char path[4096];
    FILE *f;
    strncpy(path, name, sizeof path - 1);
    path[sizeof path - 1] = 0;
    for (char *p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    f = fopen(path, "rb");
    if (!f)
        return 0;
    fclose(f);
    return 1;
}

long AddFontResourceA(const char *name) { return readable(name); }
long RemoveFontResourceA(const char *name) { return readable(name); }
