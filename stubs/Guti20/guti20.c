/* Stand-in for the Windows DLL Guti20.dll (password hashing of the batch-configuration editor's login),
   built as a Linux shared library (libGuti20.so) that Mono's DllImport("Guti20.dll") loads.
   Written from the callers: MD5Str(s, ret) writes the MD5 digest of s as 32 upper-case hex digits into ret;
   StrHash(s) returns a 32-bit hash of s (the ELF/PJW string hash).
   Mono hands strings over as UTF-8; like a Windows ANSI DLL both hash the single-byte (Latin-1) form
   of the text, characters beyond it becoming '?'. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

/* UTF-8 to Latin-1; the caller frees the result. */
static unsigned char *to_latin1(const char *s, size_t *len)
{
    size_t n = strlen(s), i = 0, j = 0;
    unsigned char *out = malloc(n + 1);
    const unsigned char *u = (const unsigned char *)s;
    while (i < n) {
        unsigned int c = u[i];
        if (c < 0x80) { i += 1; }
        else if ((c & 0xE0) == 0xC0 && i + 1 < n) { c = ((c & 0x1F) << 6) | (u[i + 1] & 0x3F); i += 2; }
        else if ((c & 0xF0) == 0xE0) { c = 0x100; i += 3; }
        else if ((c & 0xF8) == 0xF0) { c = 0x100; i += 4; }
        else { c = '?'; i += 1; }
        out[j++] = (unsigned char)(c > 0xFF ? '?' : c);
    }
    out[j] = 0;
    *len = j;
    return out;
}

/* MD5 after RFC 1321. */
static const uint32_t K[64] = {
    0xd76aa478, 0xe8c7b756, 0x242070db, 0xc1bdceee, 0xf57c0faf, 0x4787c62a, 0xa8304613, 0xfd469501,
    0x698098d8, 0x8b44f7af, 0xffff5bb1, 0x895cd7be, 0x6b901122, 0xfd987193, 0xa679438e, 0x49b40821,
    0xf61e2562, 0xc040b340, 0x265e5a51, 0xe9b6c7aa, 0xd62f105d, 0x02441453, 0xd8a1e681, 0xe7d3fbc8,
    0x21e1cde6, 0xc33707d6, 0xf4d50d87, 0x455a14ed, 0xa9e3e905, 0xfcefa3f8, 0x676f02d9, 0x8d2a4c8a,
    0xfffa3942, 0x8771f681, 0x6d9d6122, 0xfde5380c, 0xa4beea44, 0x4bdecfa9, 0xf6bb4b60, 0xbebfbc70,
    0x289b7ec6, 0xeaa127fa, 0xd4ef3085, 0x04881d05, 0xd9d4d039, 0xe6db99e5, 0x1fa27cf8, 0xc4ac5665,
    0xf4292244, 0x432aff97, 0xab9423a7, 0xfc93a039, 0x655b59c3, 0x8f0ccc92, 0xffeff47d, 0x85845dd1,
    0x6fa87e4f, 0xfe2ce6e0, 0xa3014314, 0x4e0811a1, 0xf7537e82, 0xbd3af235, 0x2ad7d2bb, 0xeb86d391 };
static const int R[64] = { 7, 12, 17, 22, 7, 12, 17, 22, 7, 12, 17, 22, 7, 12, 17, 22, 5, 9, 14, 20, 5, 9, 14, 20,
    5, 9, 14, 20, 5, 9, 14, 20, 4, 11, 16, 23, 4, 11, 16, 23, 4, 11, 16, 23, 4, 11, 16, 23, 6, 10, 15, 21, 6, 10, 15,
    21, 6, 10, 15, 21, 6, 10, 15, 21 };

static void md5(const unsigned char *msg, size_t len, unsigned char digest[16])
{
    uint32_t h[4] = { 0x67452301, 0xefcdab89, 0x98badcfe, 0x10325476 };
    size_t total = ((len + 8) / 64 + 1) * 64, off;
    unsigned char *buf = calloc(total, 1);
    uint64_t bits = (uint64_t)len * 8;
    int i;
    memcpy(buf, msg, len);
    buf[len] = 0x80;
    for (i = 0; i < 8; i++) buf[total - 8 + i] = (unsigned char)(bits >> (8 * i));
    for (off = 0; off < total; off += 64) {
        uint32_t w[16], a = h[0], b = h[1], c = h[2], d = h[3];
        for (i = 0; i < 16; i++)
            w[i] = buf[off + 4 * i] | (buf[off + 4 * i + 1] << 8) | (buf[off + 4 * i + 2] << 16) | ((uint32_t)buf[off + 4 * i + 3] << 24);
        for (i = 0; i < 64; i++) {
            uint32_t f; int g;
            if (i < 16) { f = (b & c) | (~b & d); g = i; }
            else if (i < 32) { f = (d & b) | (~d & c); g = (5 * i + 1) % 16; }
            else if (i < 48) { f = b ^ c ^ d; g = (3 * i + 5) % 16; }
            else { f = c ^ (b | ~d); g = (7 * i) % 16; }
            f += a + K[i] + w[g];
            a = d; d = c; c = b;
            b += (f << R[i]) | (f >> (32 - R[i]));
        }
        h[0] += a; h[1] += b; h[2] += c; h[3] += d;
    }
    free(buf);
    for (i = 0; i < 16; i++) digest[i] = (unsigned char)(h[i / 4] >> (8 * (i % 4)));
}

void MD5Str(const char *s, char *ret)
{
    static const char hex[] = "0123456789ABCDEF";
    unsigned char digest[16];
    size_t len;
    unsigned char *bytes = to_latin1(s ? s : "", &len);
    int i;
    md5(bytes, len, digest);
    free(bytes);
    for (i = 0; i < 16; i++) {
        ret[2 * i] = hex[digest[i] >> 4];
        ret[2 * i + 1] = hex[digest[i] & 15];
    }
    ret[32] = 0;
}

uint32_t StrHash(const char *s)
{
    size_t len, i;
    unsigned char *bytes = to_latin1(s ? s : "", &len);
    uint32_t h = 0, g;
    for (i = 0; i < len; i++) {
        h = (h << 4) + bytes[i];
        g = h & 0xF0000000u;
        if (g) h ^= g >> 24;
        h &= ~g;
    }
    free(bytes);
    return h;
}
