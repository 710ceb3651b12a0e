/* Stand-in: kernel32's profile API for Mono off Windows (see README). Exports the two calls that
 * cPrivateProfile makes, GetPrivateProfileString and GetPrivateProfileInt, read-only, as Windows
 * does them: section and key found without regard to case, the value trimmed and one pair of
 * matching quotes taken off, lines starting with ';' skipped, the default when the file, section
 * or key is missing. The INI files are CP932 (Shift_JIS) as on Japanese Windows.
 *
 * How Mono calls these (checked with MONO_LOG_MASK=dll on Mono 6.8): `Declare Auto ... Alias
 * "GetPrivateProfileString"` is looked up as "GetPrivateProfileString", then with "A"; every
 * string goes as UTF-8 char*, and the StringBuilder is a buffer of nSize + 1 bytes read back as
 * UTF-8. A String passed ByVal to a Declare is marshaled VBByRefStr: after the call Mono reads
 * back as many bytes of each string argument as the string had characters, so an argument with
 * non-ASCII text (e.g. the default "他法条例") would throw "Partial byte sequence". keep() leaves
 * a whole-character prefix in that window, the rest NUL, so the call returns; ASCII arguments
 * come back unchanged. Build: gcc -shared -fPIC -O2 -o libprofile.so profile.c */
#include <ctype.h>
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* UTF-16 units of a UTF-8 string (what String.Length was before marshaling). */
static size_t units(const char *s)
{
    size_t n = 0;
    for (const unsigned char *p = (const unsigned char *)s; *p; p++)
        if ((*p & 0xC0) != 0x80)
            n += (*p >= 0xF0) ? 2 : 1;
    return n;
}

/* Makes the first units(s) bytes of s valid UTF-8 for Mono's read-back (see above). */
static void keep(char *s)
{
    size_t win = units(s), len = strlen(s), cut = win;
    if (len == win)
        return;
    while (cut > 0 && ((unsigned char)s[cut] & 0xC0) == 0x80)
        cut--;
    memset(s + cut, 0, len - cut);
}

/* The whole file as UTF-8 (from CP932), or NULL. Backslashes become '/'. */
static char *load(const char *name)
{
    char path[4096];
    snprintf(path, sizeof path, "%s", name);
    for (char *p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    FILE *f = fopen(path, "rb");
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *raw = malloc(size + 1);
    size_t got = fread(raw, 1, size, f);
    fclose(f);
    size_t outsize = got * 3 + 1;
    char *text = malloc(outsize), *in = raw, *out = text;
    size_t inleft = got, outleft = outsize - 1;
    iconv_t cd = iconv_open("UTF-8", "CP932");
    while (inleft > 0 && iconv(cd, &in, &inleft, &out, &outleft) == (size_t)-1) {
        *out++ = '?'; /* a byte CP932 lacks */
        outleft--;
        in++;
        inleft--;
    }
    iconv_close(cd);
    *out = '\0';
    free(raw);
    return text;
}

static char *trim(char *s, char *end)
{
    while (s < end && isspace((unsigned char)*s))
        s++;
    while (end > s && isspace((unsigned char)end[-1]))
        end--;
    *end = '\0';
    return s;
}

/* The value of key in section (trimmed, unquoted), copied with malloc; NULL when missing. */
static char *lookup(const char *section, const char *key, const char *file)
{
    char *text = load(file), *value = NULL;
    if (!text)
        return NULL;
    int in = 0;
    for (char *line = text, *next; line && !value; line = next) {
        char *eol = strchr(line, '\n');
        next = eol ? eol + 1 : NULL;
        if (!eol)
            eol = line + strlen(line);
        char *s = trim(line, eol);
        if (*s == '[') {
            char *close = strchr(s, ']');
            if (close)
                in = strcasecmp(trim(s + 1, close), section) == 0;
        } else if (in && *s != ';') {
            char *eq = strchr(s, '=');
            if (eq && strcasecmp(trim(s, eq), key) == 0) {
                char *v = trim(eq + 1, eq + 1 + strlen(eq + 1));
                size_t n = strlen(v);
                if (n >= 2 && (v[0] == '"' || v[0] == '\'') && v[n - 1] == v[0]) {
                    v[n - 1] = '\0';
                    v++;
                }
                value = strdup(v);
            }
        }
    }
    free(text);
    return value;
}

int GetPrivateProfileString(char *lpAppName, char *lpKeyName, char *lpDefault,
                            char *lpReturnedString, int nSize, char *lpFileName)
{
    char *value = lookup(lpAppName, lpKeyName, lpFileName);
    if (!value) {
        /* Windows drops trailing blanks of the default. */
        value = strdup(lpDefault ? lpDefault : "");
        trim(value, value + strlen(value));
    }
    keep(lpAppName);
    keep(lpKeyName);
    if (lpDefault)
        keep(lpDefault);
    keep(lpFileName);
    if (nSize <= 0) {
        free(value);
        return 0;
    }
    /* At most nSize - 1 bytes (the buffer's size), cut at a whole character. */
    size_t n = strlen(value);
    if (n > (size_t)nSize - 1) {
        n = nSize - 1;
        while (n > 0 && ((unsigned char)value[n] & 0xC0) == 0x80)
            n--;
    }
    memcpy(lpReturnedString, value, n);
    lpReturnedString[n] = '\0';
    free(value);
    return (int)units(lpReturnedString);
}

int GetPrivateProfileInt(char *lpAppName, char *lpKeyName, int nDefault, char *lpFileName)
{
    char *value = lookup(lpAppName, lpKeyName, lpFileName);
    keep(lpAppName);
    keep(lpKeyName);
    keep(lpFileName);
    /* Missing or empty: the default; otherwise the leading integer, decimal or 0x hex (0 when
     * there is none). */
    int result = nDefault;
    if (value && *value)
        result = (int)strtol(value, NULL, strncasecmp(value, "0x", 2) == 0 ? 16 : 10);
    free(value);
    return result;
}
