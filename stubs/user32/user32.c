/*
 * Stand-in for the Windows user32.dll functions that the main program calls through P/Invoke
 * (BaseTextBox.vb: SendMessage, PostMessageA, FindWindowA, GetScrollPos, SetScrollPos,
 * GetScrollInfo; KeyStates.vb: GetKeyState). Under Mono, MDIIxrario.exe.config maps user32.dll
 * to this library; the project build compiles it into the output folder.
 * It answers as a desktop with no other windows: FindWindow finds none, every message is
 * accepted and has nothing to report, every scroll bar stands at position 0 with nothing
 * scrolled, and no key is held down. Painting and scrolling stay with Mono's own Windows Forms.
 */
#include <stdint.h>

typedef struct {
    uint32_t cbSize, fMask;
    int32_t nMin, nMax;
    uint32_t nPage;
    int32_t nPos, nTrackPos;
} SCROLLINFO;

int32_t SendMessage(void *hWnd, int32_t msg, int32_t wParam, void *lParam) { return 0; }

int32_t PostMessageA(void *hWnd, uint32_t msg, uint32_t wParam, uint32_t lParam) { return 1; }

void *FindWindowA(const char *className, const char *windowName) { return 0; }

uint32_t GetScrollPos(void *hWnd, int32_t bar) { return 0; }

int32_t SetScrollPos(void *hWnd, int32_t bar, int32_t pos, int32_t redraw) { return 0; }

int32_t GetScrollInfo(void *hWnd, int32_t bar, SCROLLINFO *si)
{
    si->nMin = si->nMax = 0;
    si->nPage = 0;
    si->nPos = si->nTrackPos = 0;
    return 1;
}

int32_t GetKeyState(int32_t virtKey) { return 0; }
