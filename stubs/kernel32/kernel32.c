/* Stands in for the Windows kernel32 INI-file calls that cIniArray declares
   (GetPrivateProfileStringA, GetPrivateProfileSectionA, GetPrivateProfileSectionNamesA,
   WritePrivateProfileStringA), built as libkernel32.so so that Mono finds it beside the program.
   Sections and keys match without regard to case; backslashes in file names become slashes. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *path_of(const char *file)
{
    char *p = strdup(file ? file : ""), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

/* Reads the file into memory; NULL when it cannot be read. */
static char *slurp(const char *file)
{
    char *p = path_of(file), *buf = NULL;
    FILE *f = fopen(p, "rb");
    free(p);
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = calloc(n + 1, 1);
    if (fread(buf, 1, n, f) != (size_t)n) n = 0;
    buf[n] = 0;
    fclose(f);
    return buf;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Splits a line into section name (returns 1), key/value (returns 2), or nothing (0). */
static int parse(char *line, char **a, char **b)
{
    char *s = trim(line), *e;
    if (*s == '[' && (e = strchr(s, ']'))) { *e = 0; *a = trim(s + 1); return 1; }
    if (*s == ';' || *s == 0) return 0;
    *a = s; *b = "";
    if ((e = strchr(s, '='))) { *e = 0; *a = trim(s); *b = trim(e + 1); }
    return 2;
}

/* Appends s and a null to out (size n), Windows style; returns 0 once the buffer is full. */
static int put(char *out, unsigned n, unsigned *len, const char *s)
{
    size_t l = strlen(s);
    if (n < 2 || *len + l + 2 > n) {
        if (n >= 2) { memcpy(out + *len, s, n - 2 - *len); out[n - 2] = 0; out[n - 1] = 0; *len = n - 2; }
        return 0;
    }
    memcpy(out + *len, s, l + 1);
    *len += l + 1;
    out[*len] = 0;
    return 1;
}

/* Lists section names (app NULL), keys of a section (key NULL), or "key=value" lines (whole). */
static unsigned list(const char *app, int whole, char *out, unsigned n, const char *file)
{
    unsigned len = 0;
    char *buf = slurp(file), *line, *save, *a, *b;
    int in = 0, k;
    if (n) out[0] = 0;
    if (n > 1) out[1] = 0;
    if (!buf) return 0;
    for (line = strtok_r(buf, "\r\n", &save); line; line = strtok_r(NULL, "\r\n", &save)) {
        char copy[4096];
        snprintf(copy, sizeof copy, "%s", line);
        k = parse(copy, &a, &b);
        if (k == 1) { in = app && strcasecmp(a, app) == 0; if (!app && !put(out, n, &len, a)) break; }
        else if (in && whole) { if (!put(out, n, &len, trim(line))) break; }
        else if (in && k == 2 && !put(out, n, &len, a)) break;
    }
    free(buf);
    return len;
}

unsigned GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                                  char *out, unsigned n, const char *file)
{
    char *buf, *line, *save, *a, *b, *val = NULL;
    int in = 0;
    size_t l;
    if (!app || !key) return list(app, 0, out, n, file);
    if (n == 0) return 0;
    buf = slurp(file);
    for (line = buf ? strtok_r(buf, "\r\n", &save) : NULL; line && !val; line = strtok_r(NULL, "\r\n", &save)) {
        int k = parse(line, &a, &b);
        if (k == 1) in = strcasecmp(a, app) == 0;
        else if (k == 2 && in && strcasecmp(a, key) == 0) val = b;
    }
    if (!val) val = (char *)(def ? def : "");
    l = strlen(val);
    if (l > 1 && (val[0] == '"' || val[0] == '\'') && val[l - 1] == val[0]) { val++; l -= 2; }
    if (l > n - 1) l = n - 1;
    memcpy(out, val, l);
    out[l] = 0;
    free(buf);
    return (unsigned)l;
}

unsigned GetPrivateProfileSectionA(const char *app, char *out, unsigned n, const char *file)
{
    return list(app ? app : "", 1, out, n, file);
}

unsigned GetPrivateProfileSectionNamesA(char *out, unsigned n, const char *file)
{
    return list(NULL, 0, out, n, file);
}

/* Sets a key; a NULL value deletes the key, a NULL key deletes the whole section. */
int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char *buf = slurp(file), *line, *save, *a, *b, *p = path_of(file);
    FILE *f;
    int in = 0, done = 0, k;
    if (!app) { free(buf); free(p); return 0; }
    f = fopen(p, "wb");
    free(p);
    if (!f) { free(buf); return 0; }
    for (line = buf ? strtok_r(buf, "\r\n", &save) : NULL; line; line = strtok_r(NULL, "\r\n", &save)) {
        char copy[4096];
        snprintf(copy, sizeof copy, "%s", line);
        k = parse(copy, &a, &b);
        if (k == 1) {
            if (in && !done && key && value) { fprintf(f, "%s=%s\r\n", key, value); done = 1; }
            in = strcasecmp(a, app) == 0;
            if (in && !key) continue;
        } else if (in && !key) continue;
        else if (in && k == 2 && strcasecmp(a, key) == 0) {
            if (value && !done) fprintf(f, "%s=%s\r\n", key, value);
            done = 1;
            continue;
        }
        fprintf(f, "%s\r\n", line);
    }
    if (!done && key && value) {
        if (!in) fprintf(f, "[%s]\r\n", app);
        fprintf(f, "%s=%s\r\n", key, value);
    }
    fclose(f);
    free(buf);
    return 1;
}
