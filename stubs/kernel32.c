/* Stand-in for the Windows host DLL kernel32: its INI calls GetPrivateProfileStringA and
   WritePrivateProfileStringA, built as libkernel32.so for Mono. It reads and writes real INI
   files. Section and key names match without regard to case; "\" in a path is taken as "/". */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* The file's lines, each without its line end; NULL when the file can't be read. */
static char **read_lines(const char *path, int *count)
{
    FILE *f = fopen(path, "r");
    char buf[4096], **lines = NULL;
    *count = 0;
    if (!f) return NULL;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        lines = realloc(lines, (*count + 1) * sizeof *lines);
        lines[(*count)++] = strdup(buf);
    }
    fclose(f);
    return lines;
}

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

/* Compares the text from s up to end, spaces trimmed, with name. */
static int same_name(const char *s, const char *end, const char *name)
{
    while (s < end && isspace((unsigned char)*s)) s++;
    while (end > s && isspace((unsigned char)end[-1])) end--;
    return (size_t)(end - s) == strlen(name) && strncasecmp(s, name, end - s) == 0;
}

/* 1 when the line is "[section]"; 0 when it heads another section; -1 when it is no heading. */
static int heads(const char *line, const char *section)
{
    const char *close;
    while (isspace((unsigned char)*line)) line++;
    if (*line != '[' || !(close = strchr(line, ']'))) return -1;
    return same_name(line + 1, close, section);
}

/* The value when the line is "key=value", else NULL. */
static const char *value_of(const char *line, const char *key)
{
    const char *eq = strchr(line, '=');
    if (!eq || !same_name(line, eq, key)) return NULL;
    for (eq++; isspace((unsigned char)*eq); eq++) ;
    return eq;
}

/* Finds section and key: *sec is the heading's line (-1: none), *end the line after the
   section's last entry, and the key's line is returned (-1: none). */
static int find(char **lines, int n, const char *section, const char *key, int *sec, int *end)
{
    int i, in = 0, found = -1;
    *sec = *end = -1;
    for (i = 0; i < n; i++) {
        int h = heads(lines[i], section);
        if (h >= 0) {
            in = h && *sec < 0;
            if (in) *sec = i, *end = i + 1;
            continue;
        }
        if (!in) continue;
        if (found < 0 && key && value_of(lines[i], key)) found = i;
        if (lines[i][strspn(lines[i], " \t")]) *end = i + 1;
    }
    return found;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    char *path = unix_path(file);
    int n, i, sec, end, line = -1, len;
    char **lines = read_lines(path, &n);
    const char *value = def ? def : "";
    if (lines && section && key) line = find(lines, n, section, key, &sec, &end);
    if (line >= 0) value = value_of(lines[line], key);
    len = strlen(value);
    while (len > 0 && isspace((unsigned char)value[len - 1])) len--;
    if (len > size - 1) len = size - 1;
    if (size > 0) {
        memcpy(ret, value, len);
        ret[len] = 0;
    }
    for (i = 0; i < n; i++) free(lines[i]);
    free(lines);
    free(path);
    return len < 0 ? 0 : len;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *path = unix_path(file);
    int n, i, sec = -1, end = -1, line = -1;
    char **lines = read_lines(path, &n);
    const char *v = value ? value : "";
    FILE *f;
    if (lines && section && key) line = find(lines, n, section, key, &sec, &end);
    f = section && key ? fopen(path, "w") : NULL;
    free(path);
    if (!f) return 0;
    for (i = 0; i < n; i++) {
        if (i == end && line < 0) fprintf(f, "%s=%s\r\n", key, v);
        if (i == line) fprintf(f, "%s=%s\r\n", key, v);
        else fprintf(f, "%s\r\n", lines[i]);
        free(lines[i]);
    }
    free(lines);
    if (sec < 0) fprintf(f, "[%s]\r\n", section);
    if (line < 0 && (sec < 0 || end == n)) fprintf(f, "%s=%s\r\n", key, v);
    fclose(f);
    return 1;
}
