/* Stand-in for the Windows KERNEL32 profile functions GetPrivateProfileStringA and
 * WritePrivateProfileStringA, which IniFileHandler calls and which Linux lacks. It reads and writes
 * INI files: section and key names compare without regard to case, lines end with CRLF, values are
 * kept as the bytes given (UTF-8 under Mono). Built as libkernel32.so and mapped by App.config. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Reads the whole file with "\" turned into "/"; returns NULL when it can't be read. */
static char *read_all(const char *name, char *path, size_t path_size)
{
    snprintf(path, path_size, "%s", name);
    for (char *p = path; *p; p++)
        if (*p == '\\') *p = '/';
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *text = malloc(n + 1);
    n = (long)fread(text, 1, n, f);
    text[n] = 0;
    fclose(f);
    return text;
}

/* The next line of text without its line break; returns the start of the line after it. */
static char *next_line(char *text, char **line)
{
    char *end = text + strcspn(text, "\r\n");
    char *after = end;
    if (*after == '\r') after++;
    if (*after == '\n') after++;
    *end = 0;
    *line = text;
    return after;
}

/* True when line is "[section]". */
static int is_section(const char *line, const char *section)
{
    size_t n = strlen(section);
    return line[0] == '[' && strncasecmp(line + 1, section, n) == 0 && line[n + 1] == ']';
}

/* The value of "key=value" when line names key, else NULL. */
static const char *key_value(const char *line, const char *key)
{
    const char *eq = strchr(line, '=');
    if (!eq || line[0] == '[' || (size_t)(eq - line) != strlen(key)) return NULL;
    return strncasecmp(line, key, eq - line) == 0 ? eq + 1 : NULL;
}

unsigned int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                                      char *buffer, unsigned int size, const char *file)
{
    char path[4096];
    char *text = read_all(file, path, sizeof path);
    unsigned int count = 0;
    int found = 0, inside = 0;
    if (size == 0) { free(text); return 0; }
    for (char *rest = text, *line; text && *rest && !found;) {
        rest = next_line(rest, &line);
        if (line[0] == '[') { inside = is_section(line, section); continue; }
        if (!inside || !strchr(line, '=')) continue;
        if (key == NULL) {
            /* key names, each ended by a NUL, the list by a second NUL */
            size_t n = strchr(line, '=') - line;
            if (count + n + 2 > size) break;
            memcpy(buffer + count, line, n);
            count += n;
            buffer[count++] = 0;
        } else if (key_value(line, key)) {
            snprintf(buffer, size, "%s", key_value(line, key));
            count = strlen(buffer);
            found = 1;
        }
    }
    if (key == NULL) {
        buffer[count] = 0;
    } else if (!found) {
        snprintf(buffer, size, "%s", def ? def : "");
        count = strlen(buffer);
    }
    free(text);
    return count;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char path[4096];
    char *text = read_all(file, path, sizeof path);
    size_t cap = (text ? 2 * strlen(text) : 0) + strlen(section) + (key ? strlen(key) : 0)
                 + (value ? strlen(value) : 0) + 16;
    char *out = calloc(cap, 1);
    int inside = 0, done = 0, seen = 0;
    size_t len = 0;
    for (char *rest = text, *line; text && *rest;) {
        rest = next_line(rest, &line);
        if (line[0] == '[') {
            if (inside && !done && key && value) {
                len += sprintf(out + len, "%s=%s\r\n", key, value);
                done = 1;
            }
            inside = is_section(line, section);
            seen |= inside;
        } else if (inside && key && key_value(line, key)) {
            if (value && !done) len += sprintf(out + len, "%s=%s\r\n", key, value);
            done = 1;
            continue;
        }
        len += sprintf(out + len, "%s\r\n", line);
    }
    if (!done && key && value) {
        if (!seen) len += sprintf(out + len, "[%s]\r\n", section);
        len += sprintf(out + len, "%s=%s\r\n", key, value);
    }
    FILE *f = fopen(path, "wb");
    if (f) {
        fwrite(out, 1, len, f);
        fclose(f);
    }
    free(text);
    free(out);
    return f != NULL;
}
