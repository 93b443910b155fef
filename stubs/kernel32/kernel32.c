/* Stand-in for the two kernel32 profile functions that BrinoNix calls, since Windows DLLs don't
   exist here: GetPrivateProfileStringA and WritePrivateProfileStringA on files of "[section]" and
   "key=value" lines. Paths may arrive with backslashes; text passes through as the bytes given. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { const char *s; size_t n; } span;

static span trim(const char *s, size_t n) {
    while (n && isspace((unsigned char)*s)) s++, n--;
    while (n && isspace((unsigned char)s[n - 1])) n--;
    return (span){s, n};
}

static int same(span a, const char *b) {
    return a.n == strlen(b) && strncasecmp(a.s, b, a.n) == 0;
}

static char *unix_path(const char *path) {
    char *p = strdup(path);
    for (char *c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

static char *read_file(const char *path, size_t *len) {
    char *p = unix_path(path);
    FILE *f = fopen(p, "rb");
    free(p);
    *len = 0;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *text = malloc(size + 1);
    *len = fread(text, 1, size, f);
    text[*len] = 0;
    fclose(f);
    return text;
}

/* Line kinds: 1 a section header (its name in *name), 2 a key line (name and value), 0 other. */
static int line_kind(span t, span *name, span *value) {
    if (t.n && t.s[0] == '[') {
        const char *close = memchr(t.s, ']', t.n);
        if (!close) return 0;
        *name = trim(t.s + 1, close - t.s - 1);
        return 1;
    }
    const char *eq = memchr(t.s, '=', t.n);
    if (!eq) return 0;
    *name = trim(t.s, eq - t.s);
    *value = trim(eq + 1, t.s + t.n - eq - 1);
    return 2;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *buf,
                             int size, const char *file) {
    size_t len;
    char *text = read_file(file, &len);
    span found = {def ? def : "", def ? strlen(def) : 0};
    int in = 0;
    for (char *line = text; line && line < text + len;) {
        char *nl = memchr(line, '\n', text + len - line);
        size_t n = nl ? (size_t)(nl - line) : (size_t)(text + len - line);
        span name, value;
        int kind = line_kind(trim(line, n), &name, &value);
        if (kind == 1) in = same(name, app);
        else if (kind == 2 && in && same(name, key)) { found = value; break; }
        line += n + 1;
    }
    int copied = 0;
    if (size > 0) {
        copied = found.n > (size_t)size - 1 ? size - 1 : (int)found.n;
        memcpy(buf, found.s, copied);
        buf[copied] = 0;
    }
    free(text);
    return copied;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file) {
    size_t len;
    char *text = read_file(file, &len);
    if (!str) str = "";
    size_t entry_len = strlen(key) + strlen(str) + 2;
    char *out = malloc(len + strlen(app) + entry_len + 8), *o = out;
    int in = 0, done = 0;
    for (char *line = text; line && line < text + len;) {
        char *nl = memchr(line, '\n', text + len - line);
        size_t n = nl ? (size_t)(nl - line) : (size_t)(text + len - line);
        span name, value;
        int kind = line_kind(trim(line, n), &name, &value);
        if (kind == 1 && in && !done) { o += sprintf(o, "%s=%s\n", key, str); done = 1; }
        if (kind == 1) in = same(name, app);
        if (kind == 2 && in && !done && same(name, key)) { o += sprintf(o, "%s=%s\n", key, str); done = 1; }
        else { memcpy(o, line, n); o += n; *o++ = '\n'; }
        line += n + 1;
    }
    if (!done) {
        if (!in) o += sprintf(o, "[%s]\n", app);
        o += sprintf(o, "%s=%s\n", key, str);
    }
    char *p = unix_path(file);
    FILE *f = fopen(p, "wb");
    free(p);
    int ok = f && fwrite(out, 1, o - out, f) == (size_t)(o - out);
    if (f) fclose(f);
    free(out);
    free(text);
    return ok;
}
