/* Stand-in for Windows' kernel32.dll: only GetPrivateProfileStringA and WritePrivateProfileStringA,
   working on real INI files. Built with gcc as libkernel32.so, which Mono loads for the library's
   Declare ... Lib "kernel32" statements. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Copies s into out (1024 bytes), dropping the spaces around it. */
static void trim(const char *s, size_t n, char *out)
{
    while (n && isspace((unsigned char)*s)) { s++; n--; }
    while (n && isspace((unsigned char)s[n - 1])) n--;
    if (n > 1023) n = 1023;
    memcpy(out, s, n);
    out[n] = 0;
}

/* Reads the file; NULL when it can't be read. */
static char *read_all(const char *file)
{
    FILE *f = fopen(file, "rb");
    long n;
    char *text;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    rewind(f);
    text = malloc(n + 1);
    text[fread(text, 1, n, f)] = 0;
    fclose(f);
    return text;
}

/* Walks the lines of text. Points key_at and key_end at the line of key in section, and sect_end
   at the end of the section's last line, or NULL where either is missing. Copies the value. */
static void find(const char *text, const char *section, const char *key,
                 const char **key_at, const char **key_end, const char **sect_end, char *value)
{
    const char *line = text, *end;
    char name[1024];
    int in_section = 0;
    *key_at = *key_end = *sect_end = NULL;
    for (; *line; line = *end ? end + 1 : end) {
        const char *eq, *close;
        end = strchr(line, '\n');
        if (!end) end = line + strlen(line);
        trim(line, end - line, name);
        if (name[0] == '[' && (close = strchr(name, ']'))) {
            char wanted[1024];
            trim(name + 1, close - name - 1, wanted);
            in_section = strcasecmp(wanted, section) == 0;
            if (in_section) *sect_end = end;
            continue;
        }
        if (!in_section) continue;
        if (name[0]) *sect_end = end;
        eq = memchr(line, '=', end - line);
        if (!eq || *key_at) continue;
        trim(line, eq - line, name);
        if (strcasecmp(name, key) == 0) {
            *key_at = line;
            *key_end = end;
            trim(eq + 1, end - eq - 1, value);
        }
    }
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    const char *key_at, *key_end, *sect_end;
    char value[1024];
    char *text = read_all(file);
    int n;
    if (size <= 0) return 0;
    snprintf(value, sizeof value, "%s", def ? def : "");
    if (text) {
        char found[1024];
        find(text, section, key, &key_at, &key_end, &sect_end, found);
        if (key_at) strcpy(value, found);
        free(text);
    }
    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(buffer, value, n);
    buffer[n] = 0;
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    const char *key_at, *key_end, *sect_end;
    char old[1024];
    char *text = read_all(file);
    FILE *f;
    if (!text) text = calloc(1, 1);
    find(text, section, key, &key_at, &key_end, &sect_end, old);
    f = fopen(file, "wb");
    if (!f) { free(text); return 0; }
    if (key_at) {
        fwrite(text, 1, key_at - text, f);
        fprintf(f, "%s=%s", key, value);
        fputs(key_end, f);
    } else if (sect_end) {
        fwrite(text, 1, sect_end - text, f);
        fprintf(f, "\n%s=%s", key, value);
        fputs(sect_end, f);
    } else {
        size_t n = strlen(text);
        fputs(text, f);
        if (n && text[n - 1] != '\n') fputc('\n', f);
        fprintf(f, "[%s]\n%s=%s\n", section, key, value);
    }
    free(text);
    return fclose(f) == 0;
}
