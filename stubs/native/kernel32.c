/* Stand-in for the four Kernel32 profile (INI file) calls that INIFILES declares, for builds
 * that are not Windows. Built as libKernel32.so and libkernel32.so beside the exe. It reads and
 * writes real INI files: section and key names match without regard to case, values are trimmed,
 * a missing key gives the default, and the return counts follow Kernel32's rules: the characters
 * copied without the terminator, and for a NUL-separated list without the list's last NUL. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define LINE 4096

static char *trim(char *s) {
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* For "[name]" gives name, else NULL. */
static char *section_of(char *line) {
    char *s = trim(line), *e;
    if (*s != '[' || !(e = strchr(s, ']'))) return NULL;
    *e = 0;
    return trim(s + 1);
}

/* Copies src into a buffer of size n, cut to fit, and gives the count copied. */
static unsigned copy_out(char *dst, unsigned n, const char *src) {
    unsigned len = strlen(src);
    if (n == 0) return 0;
    if (len > n - 1) len = n - 1;
    memcpy(dst, src, len);
    dst[len] = 0;
    return len;
}

/* Appends item and its NUL to a list; the list keeps room for its final NUL. */
static int list_add(char *buf, unsigned n, unsigned *pos, const char *item) {
    unsigned len = strlen(item);
    if (*pos + len + 2 > n) return 0;
    memcpy(buf + *pos, item, len + 1);
    *pos += len + 1;
    return 1;
}

static unsigned list_end(char *buf, unsigned n, unsigned pos) {
    if (n == 0) return 0;
    if (n == 1) { buf[0] = 0; return 0; }
    buf[pos] = 0;
    if (pos == 0) buf[1] = 0;
    return pos;
}

unsigned GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                                  char *buf, unsigned n, const char *file) {
    char line[LINE], *cur, *eq;
    int in = 0;
    FILE *f = fopen(file, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            if ((cur = section_of(line))) { in = !strcasecmp(cur, section); continue; }
            if (!in || !(eq = strchr(line, '='))) continue;
            *eq = 0;
            if (!strcasecmp(trim(line), key)) {
                fclose(f);
                return copy_out(buf, n, trim(eq + 1));
            }
        }
        fclose(f);
    }
    return copy_out(buf, n, def ? def : "");
}

unsigned GetPrivateProfileSectionA(const char *section, char *buf, unsigned n, const char *file) {
    char line[LINE], *cur, *s;
    unsigned pos = 0;
    int in = 0;
    FILE *f = fopen(file, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            if ((cur = section_of(line))) { in = !strcasecmp(cur, section); continue; }
            s = trim(line);
            if (in && *s && *s != ';' && !list_add(buf, n, &pos, s)) break;
        }
        fclose(f);
    }
    return list_end(buf, n, pos);
}

unsigned GetPrivateProfileSectionNamesA(char *buf, unsigned n, const char *file) {
    char line[LINE], *cur;
    unsigned pos = 0;
    FILE *f = fopen(file, "r");
    if (f) {
        while (fgets(line, sizeof line, f))
            if ((cur = section_of(line)) && !list_add(buf, n, &pos, cur)) break;
        fclose(f);
    }
    return list_end(buf, n, pos);
}

/* Replaces the key's line, or adds it at the end of its section, or adds the section. A NULL
 * value deletes the key. The file is read whole, then written back. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file) {
    char line[LINE], copy[LINE], *cur, *eq, *out = NULL;
    size_t len = 0;
    int in = 0, done = 0;
    FILE *f = fopen(file, "r");
    FILE *o = open_memstream(&out, &len);
    if (f) {
        while (fgets(line, sizeof line, f)) {
            if (line[strlen(line) - 1] != '\n') strcat(line, "\n");
            strcpy(copy, line);
            if ((cur = section_of(copy))) {
                if (in && !done && value) { fprintf(o, "%s=%s\n", key, value); done = 1; }
                in = !strcasecmp(cur, section);
            } else if (in && !done && (eq = strchr(copy, '='))) {
                *eq = 0;
                if (!strcasecmp(trim(copy), key)) {
                    if (value) fprintf(o, "%s=%s\n", key, value);
                    done = 1;
                    continue;
                }
            }
            fputs(line, o);
        }
        fclose(f);
    }
    if (!done && value) {
        if (!in) fprintf(o, "[%s]\n", section);
        fprintf(o, "%s=%s\n", key, value);
    }
    fclose(o);
    f = fopen(file, "w");
    if (f) {
        fwrite(out, 1, len, f);
        fclose(f);
    }
    free(out);
    return f != NULL;
}
