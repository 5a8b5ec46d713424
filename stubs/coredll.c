/* Stand-in for coredll.dll, Windows CE's system library: the clipboard calls and the
 * LocalAlloc/LocalFree that src/clsClipboard.vb makes. The clipboard is held in this process;
 * it owns the memory handed to SetClipboardData and frees it when emptied or replaced. */
#include <stdlib.h>

#define LMEM_ZEROINIT 0x40
#define FORMATS 32

static void *clip[FORMATS];
static int opened;

int OpenClipboard(void *hWndNewOwner)
{
    (void)hWndNewOwner;
    if (opened)
        return 0;
    opened = 1;
    return 1;
}

int CloseClipboard(void)
{
    if (!opened)
        return 0;
    opened = 0;
    return 1;
}

int EmptyClipboard(void)
{
    if (!opened)
        return 0;
    for (int i = 0; i < FORMATS; i++) {
        free(clip[i]);
        clip[i] = NULL;
    }
    return 1;
}

int IsClipboardFormatAvailable(unsigned int uFormat)
{
    return uFormat < FORMATS && clip[uFormat] != NULL;
}

void *GetClipboardData(unsigned int uFormat)
{
    if (!opened || uFormat >= FORMATS)
        return NULL;
    return clip[uFormat];
}

void *SetClipboardData(unsigned int uFormat, void *hMem)
{
    if (!opened || uFormat >= FORMATS || hMem == NULL)
        return NULL;
    if (clip[uFormat] != hMem)
        free(clip[uFormat]);
    clip[uFormat] = hMem;
    return hMem;
}

void *LocalAlloc(unsigned int uFlags, unsigned int uBytes)
{
    return (uFlags & LMEM_ZEROINIT) ? calloc(1, uBytes) : malloc(uBytes);
}

void *LocalFree(void *hMem)
{
    free(hMem);
    return NULL;
}
