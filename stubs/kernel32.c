/* Stand-in for the two KERNEL32.DLL profile functions that Form1 calls to keep its settings
 * (GetPrivateProfileInt, WritePrivateProfileString), for running under Mono on Linux, where
 * there is no KERNEL32. Built as a shared library and put in LD_PRELOAD: Mono maps kernel32.dll
 * to the running process, so it finds these by their plain names. Strings arrive as UTF-8.
 * A "\" in the file's path is taken as a path separator, as on Windows. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

static char *unix_path(const char *file)
{
    char *path = strdup(file), *p;
    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    return path;
}

static char *read_all(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *text;
    long size;
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    rewind(f);
    text = malloc(size + 1);
    text[fread(text, 1, size, f)] = '\0';
    fclose(f);
    return text;
}

static const char *trim(const char *s, const char *end, size_t *len)
{
    while (s < end && isspace((unsigned char)*s))
        s++;
    while (end > s && isspace((unsigned char)end[-1]))
        end--;
    *len = end - s;
    return s;
}

static int same(const char *s, size_t len, const char *name)
{
    return strlen(name) == len && strncasecmp(s, name, len) == 0;
}

/* Finds the section's header line and the key's line in it. On return *section_end is where
 * the section's lines end (NULL when the section is missing); the key's line is returned with
 * its end in *line_end, or NULL when the key is missing. */
static char *find_key(char *text, const char *section, const char *key, char **section_end, char **line_end)
{
    char *line = text, *found = NULL;
    int inside = 0;
    *section_end = NULL;
    while (*line) {
        char *end = strchr(line, '\n');
        const char *s;
        size_t len;
        if (!end)
            end = line + strlen(line);
        s = trim(line, end, &len);
        if (len >= 2 && s[0] == '[' && s[len - 1] == ']') {
            if (inside)
                return found;
            inside = same(s + 1, len - 2, section);
        } else if (inside) {
            const char *eq = memchr(s, '=', len), *name;
            size_t name_len;
            if (eq && !found && (name = trim(s, eq, &name_len), same(name, name_len, key))) {
                found = line;
                *line_end = end;
            }
        }
        line = *end ? end + 1 : end;
        if (inside)
            *section_end = line;
    }
    return found;
}

int GetPrivateProfileInt(const char *section, const char *key, int default_value, const char *file)
{
    char *path = unix_path(file), *text = read_all(path), *section_end, *line_end, *line;
    int value = default_value;
    free(path);
    if (!text)
        return value;
    line = find_key(text, section, key, &section_end, &line_end);
    if (line)
        value = atoi(strchr(line, '=') + 1);
    free(text);
    return value;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
    char *path = unix_path(file), *text = read_all(path), *section_end, *line_end, *line;
    FILE *f;
    if (!text)
        text = strdup("");
    line = find_key(text, section, key, &section_end, &line_end);
    f = fopen(path, "wb");
    free(path);
    if (!f) {
        free(text);
        return 0;
    }
    if (line) {
        if (line_end > line && line_end[-1] == '\r')
            line_end--;
        fwrite(text, 1, line - text, f);
        fprintf(f, "%s=%s", key, value);
        fputs(line_end, f);
    } else {
        /* A new key goes at the end of its section, a new section at the end of the file. */
        char *at = section_end ? section_end : text + strlen(text);
        fwrite(text, 1, at - text, f);
        if (at > text && at[-1] != '\n')
            fputs("\r\n", f);
        if (!section_end)
            fprintf(f, "[%s]\r\n", section);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(at, f);
    }
    fclose(f);
    free(text);
    return 1;
}
