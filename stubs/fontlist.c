/* Stand-in for FontList.dll, the handheld's native font enumerator: lists this machine's font
 * families through fontconfig, as UTF-16 face names that stay valid until FontList_Destroy. */
#include <fontconfig/fontconfig.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

typedef struct {
    int count;
    uint16_t **faces;
} FontList;

/* UTF-8 to a zero-ended UTF-16 string. */
static uint16_t *to_utf16(const unsigned char *s)
{
    size_t n = strlen((const char *)s);
    uint16_t *out = malloc((n + 1) * sizeof(uint16_t));
    size_t o = 0;
    while (*s) {
        uint32_t c = *s++;
        int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        c &= more ? 0x3F >> more : 0x7F;
        while (more-- && (*s & 0xC0) == 0x80)
            c = (c << 6) | (*s++ & 0x3F);
        if (c >= 0x10000) {
            c -= 0x10000;
            out[o++] = 0xD800 | (c >> 10);
            out[o++] = 0xDC00 | (c & 0x3FF);
        } else {
            out[o++] = c;
        }
    }
    out[o] = 0;
    return out;
}

static int same(const uint16_t *a, const uint16_t *b)
{
    while (*a && *a == *b)
        a++, b++;
    return *a == *b;
}

FontList *FontList_Create(void)
{
    FcPattern *pat = FcPatternCreate();
    FcObjectSet *os = FcObjectSetBuild(FC_FAMILY, (char *)0);
    FcFontSet *set = FcFontList(NULL, pat, os);
    FontList *list = calloc(1, sizeof(FontList));
    if (set) {
        list->faces = calloc(set->nfont ? set->nfont : 1, sizeof(uint16_t *));
        for (int i = 0; i < set->nfont; i++) {
            FcChar8 *family;
            if (FcPatternGetString(set->fonts[i], FC_FAMILY, 0, &family) != FcResultMatch)
                continue;
            uint16_t *face = to_utf16(family);
            int j = 0;
            while (j < list->count && !same(list->faces[j], face))
                j++;
            if (j < list->count)
                free(face);
            else
                list->faces[list->count++] = face;
        }
        FcFontSetDestroy(set);
    }
    FcObjectSetDestroy(os);
    FcPatternDestroy(pat);
    return list;
}

int FontList_GetCount(FontList *list)
{
    return list ? list->count : 0;
}

uint16_t *FontList_GetFace(FontList *list, int iFace)
{
    if (!list || iFace < 0 || iFace >= list->count)
        return NULL;
    return list->faces[iFace];
}

int FontList_Destroy(FontList *list)
{
    if (!list)
        return 0;
    for (int i = 0; i < list->count; i++)
        free(list->faces[i]);
    free(list->faces);
    free(list);
    return 1;
}
