/* Stand-in for kernel32's GetPrivateProfileString and WritePrivateProfileString (a Windows DLL,
 * not to be had here), mapped by dllmap in the configuration of Mono runs. Sections and keys are
 * found ignoring case; a file name without a folder is looked for in the working directory;
 * backslashes in a path are folder separators. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

#define MAX_LINES 4096
#define MAX_LINE 1024

static void unix_path(const char *file, char *path)
{
    strncpy(path, file, MAX_LINE - 1);
    path[MAX_LINE - 1] = 0;
    for (char *p = path; *p; p++) if (*p == '\\') *p = '/';
}

static int read_lines(const char *file, char lines[][MAX_LINE])
{
    char path[MAX_LINE];
    int n = 0;
    unix_path(file, path);
    FILE *f = fopen(path, "r");
    if (!f) return 0;
    while (n < MAX_LINES && fgets(lines[n], MAX_LINE, f)) {
        lines[n][strcspn(lines[n], "\r\n")] = 0;
        n++;
    }
    fclose(f);
    return n;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* 1 when the line is "[section]", ignoring case and blanks; -1 for another section header. */
static int is_section(const char *line, const char *section)
{
    char copy[MAX_LINE];
    strcpy(copy, line);
    char *s = trim(copy);
    if (*s != '[') return 0;
    char *end = strchr(s, ']');
    if (!end) return 0;
    *end = 0;
    return strcasecmp(trim(s + 1), section) == 0 ? 1 : -1;
}

/* The start of the value when the line is "key=value", ignoring case. */
static const char *key_value(const char *line, const char *key)
{
    const char *eq = strchr(line, '=');
    if (!eq) return NULL;
    char name[MAX_LINE];
    memcpy(name, line, eq - line);
    name[eq - line] = 0;
    return strcasecmp(trim(name), key) == 0 ? eq + 1 : NULL;
}

static int find(char lines[][MAX_LINE], int n, const char *section, const char *key, int *section_end)
{
    int in = 0;
    *section_end = -1;
    for (int i = 0; i < n; i++) {
        int s = is_section(lines[i], section);
        if (s) { in = s == 1; if (in) *section_end = i + 1; continue; }
        if (!in) continue;
        *section_end = i + 1;
        if (key_value(lines[i], key)) return i;
    }
    return -1;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *buffer, int size, const char *file)
{
    static char lines[MAX_LINES][MAX_LINE];
    int end, n = read_lines(file, lines);
    int i = find(lines, n, section, key, &end);
    char value[MAX_LINE];
    strcpy(value, i >= 0 ? key_value(lines[i], key) : (def ? def : ""));
    char *v = trim(value);
    if (size <= 0) return 0;
    strncpy(buffer, v, size - 1);
    buffer[size - 1] = 0;
    return (int)strlen(buffer);
}

int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
    static char lines[MAX_LINES][MAX_LINE];
    int end, n = read_lines(file, lines);
    int i = find(lines, n, section, key, &end);
    char entry[MAX_LINE];
    snprintf(entry, MAX_LINE, "%s=%s", key, value);
    if (i >= 0) {
        strcpy(lines[i], entry);
    } else if (n + 2 <= MAX_LINES) {
        if (end < 0) {
            snprintf(lines[n++], MAX_LINE, "[%s]", section);
            end = n;
        }
        memmove(lines[end + 1], lines[end], (size_t)(n - end) * MAX_LINE);
        strcpy(lines[end], entry);
        n++;
    }
    char path[MAX_LINE];
    unix_path(file, path);
    FILE *f = fopen(path, "w");
    if (!f) return 0;
    for (int j = 0; j < n; j++) fprintf(f, "%s\n", lines[j]);
    fclose(f);
    return 1;
}
