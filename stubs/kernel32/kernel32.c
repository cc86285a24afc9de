/* Stand-in for the Windows profile API (kernel32) used by the program under Mono on Linux; not Windows' own code. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <errno.h>
#include <fcntl.h>
#include <unistd.h>
#include <time.h>
#include <iconv.h>

#define API __attribute__((visibility("default")))

/* ---- small helpers ---- */

typedef struct { char *p; size_t n, cap; } Buf;
typedef struct { char **v; int n, cap; } Lines;

static void buf_add(Buf *b, const char *s, size_t len)
{
    if (b->n + len + 1 > b->cap) {
        size_t c = b->cap ? b->cap : 64;
        while (c < b->n + len + 1) c *= 2;
        char *q = realloc(b->p, c);
        if (!q) return;
        b->p = q; b->cap = c;
    }
    memcpy(b->p + b->n, s, len);
    b->n += len;
    b->p[b->n] = 0;
}

static void lines_ins(Lines *L, int at, char *s) /* takes ownership of s */
{
    if (!s) return;
    if (L->n == L->cap) {
        int c = L->cap ? L->cap * 2 : 32;
        char **q = realloc(L->v, c * sizeof *q);
        if (!q) { free(s); return; }
        L->v = q; L->cap = c;
    }
    memmove(L->v + at + 1, L->v + at, (L->n - at) * sizeof *L->v);
    L->v[at] = s;
    L->n++;
}

static void lines_del(Lines *L, int at)
{
    free(L->v[at]);
    memmove(L->v + at, L->v + at + 1, (L->n - at - 1) * sizeof *L->v);
    L->n--;
}

static void lines_free(Lines *L)
{
    for (int i = 0; i < L->n; i++) free(L->v[i]);
    free(L->v);
    L->v = NULL; L->n = L->cap = 0;
}

static int icase_eq(const char *a, const char *b) /* ASCII-only case folding */
{
    for (;; a++, b++) {
        unsigned char x = *a, y = *b;
        if (x >= 'A' && x <= 'Z') x += 32;
        if (y >= 'A' && y <= 'Z') y += 32;
        if (x != y) return 0;
        if (!x) return 1;
    }
}

static int is_sp(char c) { return c == ' ' || c == '\t' || c == '\r' || c == '\n' || c == '\v' || c == '\f'; }

static char *dup_trim(const char *b, const char *e)
{
    while (b < e && is_sp(*b)) b++;
    while (e > b && is_sp(e[-1])) e--;
    char *s = malloc(e - b + 1);
    if (s) { memcpy(s, b, e - b); s[e - b] = 0; }
    return s;
}

static size_t utf8_len(unsigned char c)
{
    return c < 0xC0 ? 1 : c < 0xE0 ? 2 : c < 0xF0 ? 3 : 4;
}

/* Convert with iconv; bad input is replaced by '?'. Result is NUL-terminated (2 NULs). */
static char *xconv(const char *to, const char *from, const char *in, size_t inlen, size_t *outlen)
{
    iconv_t cd = iconv_open(to, from);
    if (cd == (iconv_t)-1) return NULL;
    int to16 = !strncmp(to, "UTF-16", 6), from16 = !strncmp(from, "UTF-16", 6);
    int from8 = !strcmp(from, "UTF-8");
    size_t cap = inlen * 2 + 16, used = 0;
    char *out = malloc(cap), *ip = (char *)in;
    size_t il = inlen;
    while (out) {
        if (cap - used < 16) {
            char *q = realloc(out, cap *= 2);
            if (!q) { free(out); out = NULL; break; }
            out = q;
        }
        char *op = out + used;
        size_t ol = cap - used - 8;
        size_t r = iconv(cd, il ? &ip : NULL, &il, &op, &ol);
        used = op - out;
        if (r != (size_t)-1) { if (!il) break; continue; }
        if (errno == E2BIG) {
            char *q = realloc(out, cap *= 2);
            if (!q) { free(out); out = NULL; }
            out = q;
            continue;
        }
        if (errno == EINVAL && !il) break;
        /* EILSEQ or truncated tail: emit '?' and skip one input character */
        size_t skip = from16 ? 2 : from8 ? utf8_len((unsigned char)*ip) : 1;
        if (skip > il) skip = il;
        ip += skip; il -= skip;
        out[used++] = '?';
        if (to16) out[used++] = 0;
        if (!il) { iconv(cd, NULL, NULL, NULL, NULL); break; }
    }
    iconv_close(cd);
    if (!out) return NULL;
    out[used] = out[used + 1] = 0;
    if (outlen) *outlen = used;
    return out;
}

static char *fixpath(const char *p)
{
    char *s = strdup(p);
    if (s) for (char *q = s; *q; q++) if (*q == '\\') *q = '/';
    return s;
}

/* Read an ini file (CP932 on disk) into UTF-8 lines. Returns 0 if it cannot be read. */
static int load(const char *file, Lines *L)
{
    char *path = fixpath(file);
    FILE *f = path ? fopen(path, "rb") : NULL;
    free(path);
    if (!f) return 0;
    Buf raw = {0};
    char tmp[8192];
    size_t r;
    while ((r = fread(tmp, 1, sizeof tmp, f)) > 0) buf_add(&raw, tmp, r);
    fclose(f);
    size_t n = 0;
    char *u = xconv("UTF-8", "CP932", raw.p ? raw.p : "", raw.n, &n);
    free(raw.p);
    if (!u) return 0;
    char *s = u, *end = u + n;
    while (s < end) {
        char *nl = memchr(s, '\n', end - s), *e = nl ? nl : end;
        size_t len = e - s;
        if (len && s[len - 1] == '\r') len--;
        char *line = malloc(len + 1);
        if (line) { memcpy(line, s, len); line[len] = 0; }
        lines_ins(L, L->n, line);
        s = nl ? nl + 1 : end;
    }
    free(u);
    return 1;
}

/* Write lines (UTF-8) back as CP932 with CRLF endings. */
static int save(const char *file, Lines *L)
{
    Buf b = {0};
    for (int i = 0; i < L->n; i++) { buf_add(&b, L->v[i], strlen(L->v[i])); buf_add(&b, "\r\n", 2); }
    size_t n = 0;
    char *c = xconv("CP932", "UTF-8", b.p ? b.p : "", b.n, &n);
    free(b.p);
    char *path = fixpath(file);
    FILE *f = (c && path) ? fopen(path, "wb") : NULL;
    int ok = 0;
    if (f) {
        ok = fwrite(c, 1, n, f) == n;
        if (fclose(f) != 0) ok = 0;
    }
    free(c); free(path);
    return ok;
}

/* Section name of a "[name]" line (malloc'd), or NULL. */
static char *section_of(const char *line)
{
    while (is_sp(*line)) line++;
    if (*line != '[') return NULL;
    const char *e = strchr(line + 1, ']');
    return dup_trim(line + 1, e ? e : line + strlen(line));
}

/* Key of a "key=value" line (malloc'd), or NULL. */
static char *key_of(const char *line)
{
    const char *s = line;
    while (is_sp(*s)) s++;
    const char *eq = strchr(s, '=');
    if (*s == ';' || *s == '[' || !eq) return NULL;
    return dup_trim(s, eq);
}

static int find_section(Lines *L, const char *app)
{
    for (int i = 0; i < L->n; i++) {
        char *s = section_of(L->v[i]);
        int m = s && icase_eq(s, app);
        free(s);
        if (m) return i;
    }
    return -1;
}

static int section_end(Lines *L, int start)
{
    int i = start + 1;
    for (; i < L->n; i++) {
        char *s = section_of(L->v[i]);
        free(s);
        if (s) break;
    }
    return i;
}

static int find_key(Lines *L, int s, int e, const char *key)
{
    for (int i = s + 1; i < e; i++) {
        char *k = key_of(L->v[i]);
        int m = k && icase_eq(k, key);
        free(k);
        if (m) return i;
    }
    return -1;
}

static int is_blank(const char *s) { while (is_sp(*s)) s++; return !*s; }

/* Copy a string, truncating on a UTF-8 character boundary. */
static int copy_str(char *out, int nSize, const char *s, size_t len)
{
    if (len > (size_t)nSize - 1) {
        len = nSize - 1;
        while (len > 0 && ((unsigned char)s[len] & 0xC0) == 0x80) len--;
    }
    memcpy(out, s, len);
    out[len] = 0;
    return (int)len;
}

/* Copy a NUL-separated list (len includes each item's NUL) plus a final NUL. */
static int copy_list(char *out, int nSize, const char *d, size_t len)
{
    if (len + 1 <= (size_t)nSize) {
        if (len) memcpy(out, d, len);
        out[len] = 0;
        if (!len && nSize >= 2) out[1] = 0;
        return (int)len;
    }
    if (nSize < 2) { out[0] = 0; return 0; }
    size_t k = nSize - 2;
    while (k > 0 && ((unsigned char)d[k] & 0xC0) == 0x80) k--;
    memcpy(out, d, k);
    memset(out + k, 0, nSize - k);
    return nSize - 2;
}

static void list_sections(Lines *L, Buf *b)
{
    for (int i = 0; i < L->n; i++) {
        char *s = section_of(L->v[i]);
        if (s) { buf_add(b, s, strlen(s) + 1); free(s); }
    }
}

/* ---- exported API ---- */

static int get_string(const char *app, const char *key, const char *def, char *out, int nSize, const char *file)
{
    if (!out || nSize <= 0) return 0;
    Lines L = {0};
    if (file) load(file, &L);
    Buf b = {0};
    int ret;
    if (!app) {
        list_sections(&L, &b);
        ret = copy_list(out, nSize, b.p, b.n);
    } else {
        int s = find_section(&L, app);
        if (!key) {
            if (s >= 0) {
                int e = section_end(&L, s);
                for (int i = s + 1; i < e; i++) {
                    char *k = key_of(L.v[i]);
                    if (k) { buf_add(&b, k, strlen(k) + 1); free(k); }
                }
            }
            ret = copy_list(out, nSize, b.p, b.n);
        } else {
            int k = s >= 0 ? find_key(&L, s, section_end(&L, s), key) : -1;
            if (k >= 0) {
                const char *eq = strchr(L.v[k], '=');
                char *v = dup_trim(eq + 1, eq + 1 + strlen(eq + 1));
                size_t n = v ? strlen(v) : 0;
                const char *p = v ? v : "";
                if (n >= 2 && (p[0] == '"' || p[0] == '\'') && p[n - 1] == p[0]) { p++; n -= 2; }
                ret = copy_str(out, nSize, p, n);
                free(v);
            } else {
                const char *d = def ? def : "";
                size_t n = strlen(d);
                while (n && d[n - 1] == ' ') n--;
                ret = copy_str(out, nSize, d, n);
            }
        }
    }
    free(b.p);
    lines_free(&L);
    return ret;
}

API int GetPrivateProfileString(const char *app, const char *key, const char *def, char *out, int nSize, const char *file)
{ return get_string(app, key, def, out, nSize, file); }

API int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *out, int nSize, const char *file)
{ return get_string(app, key, def, out, nSize, file); }

static int write_string(const char *app, const char *key, const char *value, const char *file)
{
    if (!file || !app) return 0;
    Lines L = {0};
    load(file, &L);
    int s = find_section(&L, app), ok = 1, dirty = 1;
    if (!key) {                                  /* delete section */
        if (s >= 0) { int e = section_end(&L, s); while (e-- > s) lines_del(&L, s); }
        else dirty = 0;
    } else {
        char *k = dup_trim(key, key + strlen(key));
        int ki = s >= 0 ? find_key(&L, s, section_end(&L, s), k) : -1;
        if (!value) {                            /* delete key */
            if (ki >= 0) lines_del(&L, ki); else dirty = 0;
        } else {
            Buf b = {0};
            char *old = ki >= 0 ? key_of(L.v[ki]) : NULL;
            const char *kk = old ? old : k;
            buf_add(&b, kk, strlen(kk)); buf_add(&b, "=", 1); buf_add(&b, value, strlen(value));
            free(old);
            if (ki >= 0) { free(L.v[ki]); L.v[ki] = b.p; }
            else if (s >= 0) {
                int at = section_end(&L, s);
                while (at > s + 1 && is_blank(L.v[at - 1])) at--;
                lines_ins(&L, at, b.p);
            } else {
                Buf h = {0};
                buf_add(&h, "[", 1); buf_add(&h, app, strlen(app)); buf_add(&h, "]", 1);
                lines_ins(&L, L.n, h.p);
                lines_ins(&L, L.n, b.p);
            }
        }
        free(k);
    }
    if (dirty) ok = save(file, &L);
    lines_free(&L);
    return ok;
}

API int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{ return write_string(app, key, value, file); }

API int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{ return write_string(app, key, value, file); }

static int section_names_w(uint16_t *buf, int nSize, const uint16_t *file)
{
    if (!buf || nSize <= 0) return 0;
    Lines L = {0};
    Buf b = {0};
    if (file) {
        size_t fl = 0;
        while (file[fl]) fl++;
        char *f8 = xconv("UTF-8", "UTF-16LE", (const char *)file, fl * 2, NULL);
        if (f8) load(f8, &L);
        free(f8);
    }
    list_sections(&L, &b);
    lines_free(&L);
    size_t wb = 0;
    char *w = xconv("UTF-16LE", "UTF-8", b.p ? b.p : "", b.n, &wb);
    free(b.p);
    size_t wn = w ? wb / 2 : 0;
    int ret;
    if (wn + 1 <= (size_t)nSize) {
        if (wn) memcpy(buf, w, wn * 2);
        buf[wn] = 0;
        if (!wn && nSize >= 2) buf[1] = 0;
        ret = (int)wn;
    } else if (nSize < 2) {
        buf[0] = 0; ret = 0;
    } else {
        size_t k = nSize - 2;
        uint16_t last;
        if (k > 0) { memcpy(&last, w + (k - 1) * 2, 2); if (last >= 0xD800 && last <= 0xDBFF) k--; }
        memcpy(buf, w, k * 2);
        for (size_t i = k; i < (size_t)nSize; i++) buf[i] = 0;
        ret = nSize - 2;
    }
    free(w);
    return ret;
}

API int GetPrivateProfileSectionNamesW(uint16_t *buf, int nSize, const uint16_t *file)
{ return section_names_w(buf, nSize, file); }

API int GetPrivateProfileSectionNames(uint16_t *buf, int nSize, const uint16_t *file)
{ return section_names_w(buf, nSize, file); }

API int GetTempFileNameA(const char *path, const char *prefix, unsigned int unique, char *out)
{
    if (!path || !out) return 0;
    char pre[16] = "", name[4096];
    size_t pi = 0;
    for (int c = 0; prefix && prefix[pi] && c < 3; c++) {
        size_t l = utf8_len((unsigned char)prefix[pi]);
        while (l-- && prefix[pi] && pi < sizeof pre - 1) { pre[pi] = prefix[pi]; pi++; }
    }
    pre[pi] = 0;
    size_t pl = strlen(path);
    const char *sep = (!pl || path[pl - 1] == '\\' || path[pl - 1] == '/') ? "" : "\\";
    unsigned n = unique & 0xFFFF;
    if (unique) {
        int len = snprintf(name, sizeof name, "%s%s%s%X.TMP", path, sep, pre, n);
        if (len < 0 || len >= 260) return 0;
        memcpy(out, name, len + 1);
        return (int)unique;
    }
    n = ((unsigned)time(NULL) ^ (unsigned)getpid()) & 0xFFFF;
    if (!n) n = 1;
    for (int i = 0; i < 0xFFFF; i++, n = n % 0xFFFF + 1) {
        int len = snprintf(name, sizeof name, "%s%s%s%X.TMP", path, sep, pre, n);
        if (len < 0 || len >= 260) return 0;
        char *fp = fixpath(name);
        if (!fp) return 0;
        int fd = open(fp, O_WRONLY | O_CREAT | O_EXCL, 0666);
        int err = errno;
        free(fp);
        if (fd >= 0) { close(fd); memcpy(out, name, len + 1); return (int)n; }
        if (err != EEXIST) return 0;
    }
    return 0;
}
