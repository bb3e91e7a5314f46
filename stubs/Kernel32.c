/* Stand-in for Windows' Kernel32.dll, built as libKernel32.so for Mono (see
 * ContentManager.dll.config). It holds only GetPrivateProfileInt, which AppConfig.Version
 * calls: the integer of key in [section] of an INI file, else the default. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s))
        s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1]))
        *--end = '\0';
    return s;
}

unsigned int GetPrivateProfileInt(const char *section, const char *key, int def, const char *file)
{
    char line[1024];
    int in_section = 0;
    unsigned int result = (unsigned int)def;
    FILE *f = fopen(file, "r");
    if (f == NULL)
        return result;
    while (fgets(line, sizeof line, f) != NULL)
    {
        char *s = trim(line), *eq;
        if (*s == '[')
        {
            char *close = strchr(s, ']');
            if (close != NULL)
                *close = '\0';
            in_section = strcasecmp(trim(s + 1), section) == 0;
        }
        else if (in_section && (eq = strchr(s, '=')) != NULL)
        {
            *eq = '\0';
            if (strcasecmp(trim(s), key) == 0)
            {
                result = (unsigned int)strtol(trim(eq + 1), NULL, 10);
                break;
            }
        }
    }
    fclose(f);
    return result;
}
