/* Stand-in for the one kernel32 function the add-ins call, LCMapString (Unicode): maps Chinese
 * text to traditional (LCMAP_TRADITIONAL_CHINESE) or simplified (LCMAP_SIMPLIFIED_CHINESE)
 * script through OpenCC, writing at most cchDest UTF-16 units into the caller's buffer. */
#include <opencc/opencc.h>
#include <stdint.h>
#include <stdlib.h>

#define LCMAP_SIMPLIFIED_CHINESE 0x02000000
#define LCMAP_TRADITIONAL_CHINESE 0x04000000

static char *to_utf8(const uint16_t *s, int n, size_t *len)
{
    char *out = malloc((size_t)n * 4 + 1), *p = out;
    for (int i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (c < 0x80) *p++ = (char)c;
        else if (c < 0x800) { *p++ = (char)(0xC0 | c >> 6); *p++ = (char)(0x80 | (c & 0x3F)); }
        else if (c < 0x10000) { *p++ = (char)(0xE0 | c >> 12); *p++ = (char)(0x80 | (c >> 6 & 0x3F)); *p++ = (char)(0x80 | (c & 0x3F)); }
        else { *p++ = (char)(0xF0 | c >> 18); *p++ = (char)(0x80 | (c >> 12 & 0x3F)); *p++ = (char)(0x80 | (c >> 6 & 0x3F)); *p++ = (char)(0x80 | (c & 0x3F)); }
    }
    *p = 0;
    *len = (size_t)(p - out);
    return out;
}

static int to_utf16(const unsigned char *s, uint16_t *out, int max)
{
    int n = 0;
    while (*s && n < max) {
        uint32_t c = *s++;
        int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        c &= more == 3 ? 0x07 : more == 2 ? 0x0F : more == 1 ? 0x1F : 0x7F;
        while (more-- > 0 && *s) c = c << 6 | (*s++ & 0x3F);
        if (c >= 0x10000 && n + 1 < max) { c -= 0x10000; out[n++] = (uint16_t)(0xD800 + (c >> 10)); out[n++] = (uint16_t)(0xDC00 + (c & 0x3FF)); }
        else out[n++] = (uint16_t)c;
    }
    return n;
}

int LCMapStringW(int locale, int flags, const uint16_t *src, int cch_src, uint16_t *dest, int cch_dest)
{
    static opencc_t to_traditional = (opencc_t)-1, to_simplified = (opencc_t)-1;
    int traditional = (flags & LCMAP_TRADITIONAL_CHINESE) != 0;
    opencc_t *cc = traditional ? &to_traditional : &to_simplified;
    if (*cc == (opencc_t)-1) *cc = opencc_open(traditional ? "s2t.json" : "t2s.json");
    if (cch_src < 0) for (cch_src = 0; src[cch_src]; cch_src++) ;
    size_t len;
    char *utf8 = to_utf8(src, cch_src, &len);
    char *converted = *cc == (opencc_t)-1 ? NULL : opencc_convert_utf8(*cc, utf8, len);
    int n = converted ? to_utf16((const unsigned char *)converted, dest, cch_dest) : 0;
    if (converted) opencc_convert_utf8_free(converted);
    free(utf8);
    return n;
}

int LCMapString(int locale, int flags, const uint16_t *src, int cch_src, uint16_t *dest, int cch_dest)
{
    return LCMapStringW(locale, flags, src, cch_src, dest, cch_dest);
}
