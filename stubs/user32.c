/*
 * Stand-in for user32.dll: the logging program's main window and the bit of Windows that lists
 * windows, for Mono (built as libuser32.so beside the exe). The windows come from a plain text
 * file named by OBROTRA_WINDOW_FILE, read again at each FindWindow: one line a window, its
 * class, a tab, its text; the first line is the top window, the rest its child controls in
 * order. One other top-level window (the desktop's) is always listed before it.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define WM_GETTEXT 0x000D
#define MAX_WINDOWS 256
#define DESKTOP 0x100   /* the other top-level window */
#define TOP 0x200       /* the file's first line; its children follow at TOP + 1, TOP + 2, ... */

typedef int (*enum_proc)(int hWnd, int lParam);

static char classes[MAX_WINDOWS][256] = {"Progman"};
static char texts[MAX_WINDOWS][256] = {"Program Manager"};
static int count = 1;   /* index 0 is the desktop; 1 the top window; 2.. its children */

static void load(void)
{
    const char *path = getenv("OBROTRA_WINDOW_FILE");
    FILE *f = path ? fopen(path, "r") : NULL;
    char line[600];
    count = 1;
    if (!f)
        return;
    while (count < MAX_WINDOWS && fgets(line, sizeof line, f)) {
        char *tab = strchr(line, '\t');
        line[strcspn(line, "\r\n")] = '\0';
        if (tab)
            *tab++ = '\0';
        snprintf(classes[count], sizeof classes[count], "%s", line);
        snprintf(texts[count], sizeof texts[count], "%s", tab ? tab : "");
        count++;
    }
    fclose(f);
}

static int index_of(int hWnd)
{
    if (hWnd == DESKTOP)
        return 0;
    if (hWnd >= TOP && hWnd - TOP + 1 < count)
        return hWnd - TOP + 1;
    return -1;
}

static int copy_out(const char *from, char *to, int max)
{
    int n = (int)strlen(from);
    if (max <= 0)
        return 0;
    if (n > max - 1)
        n = max - 1;
    memcpy(to, from, n);
    to[n] = '\0';
    return n;
}

int FindWindow(const char *lpClassName, const char *lpWindowName)
{
    load();
    if (count > 1 && lpClassName && strcmp(lpClassName, classes[1]) == 0
        && (!lpWindowName || strcmp(lpWindowName, texts[1]) == 0))
        return TOP;
    if (lpClassName && strcmp(lpClassName, classes[0]) == 0
        && (!lpWindowName || strcmp(lpWindowName, texts[0]) == 0))
        return DESKTOP;
    return 0;
}

int FindWindowA(const char *lpClassName, const char *lpWindowName)
{
    return FindWindow(lpClassName, lpWindowName);
}

int EnumWindows(enum_proc lpEnumFunc, int lParam)
{
    if (!lpEnumFunc(DESKTOP, lParam))
        return 1;
    if (count > 1)
        lpEnumFunc(TOP, lParam);
    return 1;
}

int EnumChildWindows(int hwndParent, enum_proc lpEnumFunc, int lParam)
{
    if (hwndParent != TOP)
        return 0;
    for (int i = 2; i < count; i++)
        if (!lpEnumFunc(TOP + i - 1, lParam))
            break;
    return 1;
}

int GetClassNameA(int hWnd, char *lpClassName, int nMaxCount)
{
    int i = index_of(hWnd);
    return i < 0 ? 0 : copy_out(classes[i], lpClassName, nMaxCount);
}

int SendMessageA(int hWnd, int wMsg, int wParam, char *lParam)
{
    int i = index_of(hWnd);
    if (i < 0 || wMsg != WM_GETTEXT)
        return 0;
    return copy_out(texts[i], lParam, wParam);
}
