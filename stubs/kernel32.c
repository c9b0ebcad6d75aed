/*
 * Stand-in for the Windows KERNEL32.DLL under Mono (Linux and other non-Windows systems).
 *
 * Mono has no KERNEL32.DLL; AutoLogGetter.exe.config (from stubs/AutoLogGetter.mono.config,
 * used by non-Windows builds only) maps "kernel32.dll" to this library. It provides only the
 * three INI-file calls that src/lib_common.vb declares:
 *   GetPrivateProfileString, GetPrivateProfileInt, WritePrivateProfileString.
 * Off Windows, Mono passes their strings as UTF-8 (for CharSet.Ansi and CharSet.Auto alike),
 * so the INI file is read and written as UTF-8 text, byte for byte as given.
 *
 * File format as on Windows: "[section]" lines and "key=value" lines; section and key names
 * compare case-insensitively (ASCII); blanks around names and values are ignored, and a value
 * wrapped in matching quotes is read without them. Other lines (comments, blank lines) are kept
 * as they are when the file is rewritten. Existing CRLF line ends are kept; a new file gets LF.
 * Not supported (AutoLogGetter never asks): a NULL section or key name in the two Get calls,
 * which on Windows lists the names; here it just gives the default.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* Whole file, NUL-terminated; NULL when it cannot be read (missing file). */
static char *read_file(const char *path, size_t *len)
{
    FILE *f = fopen(path, "rb");
    char *buf = NULL;
    size_t n = 0, cap = 0, got;

    if (!f)
        return NULL;
    do {
        if (cap - n < 4096) {
            char *p = realloc(buf, cap = cap * 2 + 4096 + 1);
            if (!p) {
                free(buf);
                fclose(f);
                return NULL;
            }
            buf = p;
        }
        got = fread(buf + n, 1, cap - n - 1, f);
        n += got;
    } while (got > 0);
    fclose(f);
    buf[n] = '\0';
    *len = n;
    return buf;
}

/* One line of the buffer: [start, end) is its text without the line end; next starts the
 * following line. */
struct line {
    const char *start, *end, *next;
};

static int next_line(const char *p, const char *eof, struct line *l)
{
    const char *nl;

    if (p >= eof)
        return 0;
    nl = memchr(p, '\n', (size_t)(eof - p));
    l->start = p;
    l->next = nl ? nl + 1 : eof;
    l->end = nl ? nl : eof;
    if (l->end > p && l->end[-1] == '\r')
        l->end--;
    return 1;
}

static int is_blank(char c)
{
    return c == ' ' || c == '\t';
}

static void trim(const char **s, const char **e)
{
    while (*s < *e && is_blank(**s))
        (*s)++;
    while (*e > *s && is_blank((*e)[-1]))
        (*e)--;
}

/* Does the span [s, e) name `name`, ignoring ASCII case? */
static int same_name(const char *s, const char *e, const char *name)
{
    size_t n = strlen(name), i;

    if ((size_t)(e - s) != n)
        return 0;
    for (i = 0; i < n; i++) {
        unsigned char a = (unsigned char)s[i], b = (unsigned char)name[i];
        if (a >= 'A' && a <= 'Z')
            a += 'a' - 'A';
        if (b >= 'A' && b <= 'Z')
            b += 'a' - 'A';
        if (a != b)
            return 0;
    }
    return 1;
}

/* If the line is a "[name]" header, set [*s, *e) to the name and return 1. */
static int section_name(const struct line *l, const char **s, const char **e)
{
    const char *p = l->start, *q;

    while (p < l->end && is_blank(*p))
        p++;
    if (p == l->end || *p != '[')
        return 0;
    p++;
    q = memchr(p, ']', (size_t)(l->end - p));
    *s = p;
    *e = q ? q : l->end;
    trim(s, e);
    return 1;
}

/* If the line is "key=value", set the trimmed key and value spans and return 1. */
static int key_value(const struct line *l, const char **ks, const char **ke,
                     const char **vs, const char **ve)
{
    const char *eq = memchr(l->start, '=', (size_t)(l->end - l->start));

    if (!eq)
        return 0;
    *ks = l->start;
    *ke = eq;
    trim(ks, ke);
    *vs = eq + 1;
    *ve = l->end;
    trim(vs, ve);
    return 1;
}

/* Where a section and one of its keys are in the buffer. */
struct place {
    const char *sec;      /* start of the "[section]" line, NULL if there is none */
    const char *sec_end;  /* start of the next section's line, or end of buffer */
    const char *append;   /* just after the section's last non-blank line */
    struct line key;      /* the key's line, key.start NULL if there is none */
    const char *ks, *ke;  /* the key's name as the file spells it */
    const char *vs, *ve;  /* the key's value */
};

static void find(const char *buf, const char *eof, const char *section, const char *key,
                 struct place *pl)
{
    const char *p = buf, *s, *e, *vs, *ve;
    struct line l;
    int in_sec = 0;

    memset(pl, 0, sizeof *pl);
    pl->sec_end = eof;
    while (next_line(p, eof, &l)) {
        p = l.next;
        if (section_name(&l, &s, &e)) {
            if (in_sec) {
                pl->sec_end = l.start;
                return;
            }
            if (!pl->sec && same_name(s, e, section)) {
                in_sec = 1;
                pl->sec = l.start;
                pl->append = l.next;
            }
            continue;
        }
        if (!in_sec)
            continue;
        s = l.start;
        e = l.end;
        trim(&s, &e);
        if (s < e)
            pl->append = l.next;
        if (key && !pl->key.start && key_value(&l, &s, &e, &vs, &ve) && same_name(s, e, key)) {
            pl->key = l;
            pl->ks = s;
            pl->ke = e;
            pl->vs = vs;
            pl->ve = ve;
        }
    }
}

/* Looks the value up; on success [*vs, *ve) is in *buf, which the caller frees. */
static int lookup(const char *section, const char *key, const char *file,
                  char **buf, const char **vs, const char **ve)
{
    struct place pl;
    size_t len;

    *buf = NULL;
    if (!section || !key || !file || !(*buf = read_file(file, &len)))
        return 0;
    find(*buf, *buf + len, section, key, &pl);
    if (!pl.key.start)
        return 0;
    *vs = pl.vs;
    *ve = pl.ve;
    /* As on Windows, a value in matching quotes is returned without them. */
    if (*ve - *vs >= 2 && (**vs == '"' || **vs == '\'') && (*ve)[-1] == **vs) {
        (*vs)++;
        (*ve)--;
    }
    return 1;
}

/* Copies the value (or the default) into out, which holds size chars (UTF-8 bytes here), cut
 * to fit and NUL-terminated; returns the number of chars copied, not counting the NUL.
 * (lib_common.vb passes a StringBuilder of Capacity 65536 with size = Capacity; Mono hands
 * over a native buffer of Capacity + 1 bytes for it, so size bytes always fit.) */
unsigned int GetPrivateProfileString(const char *section, const char *key, const char *def,
                                     char *out, unsigned int size, const char *file)
{
    char *buf;
    const char *vs, *ve;
    size_t n;

    if (!out || size == 0)
        return 0;
    if (!lookup(section, key, file, &buf, &vs, &ve)) {
        vs = def ? def : "";
        ve = vs + strlen(vs);
        while (ve > vs && ve[-1] == ' ') /* Windows drops the default's trailing blanks */
            ve--;
    }
    n = (size_t)(ve - vs);
    if (n > size - 1) {
        n = size - 1;
        /* Cut at a UTF-8 character boundary, not inside a character. */
        while (n > 0 && ((unsigned char)vs[n] & 0xC0) == 0x80)
            n--;
    }
    memcpy(out, vs, n);
    out[n] = '\0';
    free(buf);
    return (unsigned int)n;
}

/* The value's leading signed decimal integer, as Windows reads it ("-1" gives -1, text that is
 * not a number gives 0); the default when the file, section or key is missing or the value is
 * empty. */
int GetPrivateProfileInt(const char *section, const char *key, int def, const char *file)
{
    char *buf;
    const char *p, *e;
    unsigned int v = 0;
    int neg = 0;

    if (!lookup(section, key, file, &buf, &p, &e) || p == e) {
        free(buf);
        return def;
    }
    while (p < e && is_blank(*p))
        p++;
    if (p < e && (*p == '-' || *p == '+'))
        neg = *p++ == '-';
    while (p < e && *p >= '0' && *p <= '9')
        v = v * 10 + (unsigned int)(*p++ - '0');
    free(buf);
    return (int)(neg ? 0u - v : v);
}

/* Sets section/key to value, creating the file, section and key as needed or replacing the
 * existing value. As on Windows, a NULL value deletes the key and a NULL key deletes the whole
 * section. Returns nonzero on success, 0 on failure. */
int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
    size_t len = 0;
    char *buf, *text = NULL;
    const char *eof, *from, *to, *eol;
    struct place pl;
    FILE *f;
    int ok;

    if (!section || !file)
        return 0;
    buf = read_file(file, &len);
    if (!buf && !(buf = calloc(1, 1)))
        return 0;
    eof = buf + len;
    {
        const char *nl = memchr(buf, '\n', len);
        eol = nl && nl > buf && nl[-1] == '\r' ? "\r\n" : "\n";
    }
    find(buf, eof, section, key, &pl);

    /* The new file is buf with [from, to) replaced by text. */
    from = to = eof;
    if (!key) {
        if (pl.sec) { /* delete the section */
            from = pl.sec;
            to = pl.sec_end;
        }
    } else if (!value) {
        if (pl.key.start) { /* delete the key */
            from = pl.key.start;
            to = pl.key.next;
        }
    } else {
        size_t size = strlen(section) + strlen(key) + strlen(value) + 16;
        const char *lead;

        if (!(text = malloc(size))) {
            free(buf);
            return 0;
        }
        if (pl.key.start) {
            from = pl.key.start;
            to = pl.key.end;
        } else if (pl.sec) {
            from = to = pl.append;
        }
        /* A line added at the end of a file whose last line has no line end needs one first. */
        lead = from == eof && len && eof[-1] != '\n' ? eol : "";
        if (pl.key.start) /* replace the value, keeping the key as the file spells it */
            snprintf(text, size, "%.*s=%s", (int)(pl.ke - pl.ks), pl.ks, value);
        else if (pl.sec) /* add the key at the end of the section */
            snprintf(text, size, "%s%s=%s%s", lead, key, value, eol);
        else /* add the section at the end of the file */
            snprintf(text, size, "%s[%s]%s%s=%s%s", lead, section, eol, key, value, eol);
    }
    if (!text && from == to) { /* nothing to delete */
        free(buf);
        return 1;
    }

    f = fopen(file, "wb");
    ok = f != NULL;
    if (ok) {
        fwrite(buf, 1, (size_t)(from - buf), f);
        if (text)
            fputs(text, f);
        fwrite(to, 1, (size_t)(eof - to), f);
        ok = !ferror(f);
        ok = fclose(f) == 0 && ok;
    }
    free(text);
    free(buf);
    return ok;
}
