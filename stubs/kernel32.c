/* Stand-in for kernel32's GetPrivateProfileStringA, the one kernel32 entry point Data Loader
 * calls: reads a key of a section of an INI file. The path may come with backslashes. As the
 * API does, it gives the default when the file, section or key is missing, and returns the
 * number of characters copied. */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

static char *trim(char *text)
{
    char *end = text + strlen(text);
    while (isspace((unsigned char)*text))
        text++;
    while (end > text && isspace((unsigned char)end[-1]))
        *--end = 0;
    return text;
}

static int copy(const char *value, char *out, int size)
{
    int length = (int)strlen(value);
    if (size <= 0)
        return 0;
    if (length > size - 1)
        length = size - 1;
    memcpy(out, value, (size_t)length);
    out[length] = 0;
    return length;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *fallback,
                             char *out, int size, const char *filename)
{
    char path[4096], line[1024], *text, *equals;
    int in_section = 0;
    FILE *ini;
    snprintf(path, sizeof path, "%s", filename);
    for (char *c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    ini = fopen(path, "r");
    if (ini != NULL) {
        while (fgets(line, sizeof line, ini)) {
            text = trim(line);
            if (*text == '[') {
                text[strcspn(text, "]")] = 0;
                in_section = strcasecmp(text + 1, section) == 0;
            } else if (in_section && (equals = strchr(text, '=')) != NULL) {
                *equals = 0;
                if (strcasecmp(trim(text), key) == 0) {
                    fclose(ini);
                    return copy(trim(equals + 1), out, size);
                }
            }
        }
        fclose(ini);
    }
    return copy(fallback ? fallback : "", out, size);
}
