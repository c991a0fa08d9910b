/* Stands in for Windows' user32 and a running AutoCAD, neither of which is on these machines.
 * It exports the six user32 entry points that 2ver20's Form1 declares and draws nothing: AutoCAD
 * counts as running while ACAD_DRAWING names a file, each command it receives is appended to that
 * file as a line, and the points of "_id" come from the lines "x,y,z" of the file ACAD_PICKS. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define WM_GETTEXT 0x0D
#define WM_GETTEXTLENGTH 0x0E
#define WM_COPYDATA 0x4A

enum { DESKTOP = 1, FRAME, BAR, BAR_CHILD, BAR_GRANDCHILD, COMMAND_LINE, HISTORY };

static const char *captions[] = { "", "Program Manager", "AutoCAD 2006 - [Drawing1.dwg]",
    "AutoCAD コマンド ライン", "", "", "Headlands", "MountTam" };
static const char *classes[] = { "", "Progman", "Afx:400000:8:10003:0:0",
    "Afx:400000:b:10003:6:0", "Afx:400000:0", "Afx:400000:0", "Edit", "Edit" };

static char session[4096];     /* the ACAD_DRAWING that the state below belongs to */
static char *history;          /* lines joined by CR LF */
static int waiting;            /* an _id waits for a point */
static int picks_used;

static const char *drawing(void)
{
    const char *path = getenv("ACAD_DRAWING");
    if (path == NULL || *path == '\0')
        return NULL;
    if (strcmp(path, session) != 0) {  /* another drawing: AutoCAD starts anew */
        snprintf(session, sizeof session, "%s", path);
        free(history);
        history = NULL;
        waiting = 0;
        picks_used = 0;
    }
    return path;
}

static void add_history(const char *line)
{
    size_t old = history ? strlen(history) : 0;
    history = realloc(history, old + strlen(line) + 3);
    if (old == 0)
        history[0] = '\0';
    else
        strcat(history, "\r\n");
    strcat(history, line);
}

static void record(const char *line)
{
    FILE *f = fopen(drawing(), "a");
    if (f == NULL)
        return;
    fprintf(f, "%s\n", line);
    fclose(f);
}

static int copy_text(const char *text, char *buffer, int cch)
{
    int n = (int)strlen(text);
    if (cch <= 0)
        return 0;
    if (n > cch - 1)
        n = cch - 1;
    memcpy(buffer, text, n);
    buffer[n] = '\0';
    return n;
}

/* The next unused "x,y,z" of ACAD_PICKS, as the user's click. */
static int next_pick(double *x, double *y, double *z)
{
    const char *path = getenv("ACAD_PICKS");
    FILE *f = path ? fopen(path, "r") : NULL;
    char line[256];
    int index = 0, found = 0;
    if (f == NULL)
        return 0;
    while (!found && fgets(line, sizeof line, f) != NULL)
        if (sscanf(line, "%lf,%lf,%lf", x, y, z) == 3 && index++ == picks_used)
            found = 1;
    fclose(f);
    picks_used += found;
    return found;
}

static void command(const char *text)
{
    char line[4096], point[256];
    double x, y, z;
    size_t i;
    for (i = 0; text[i] != '\0' && i < sizeof line - 1; i++)
        line[i] = text[i] == '\r' ? '|' : text[i];
    line[i] = '\0';
    record(line);
    if (*text == 27) {
        if (waiting)
            add_history("*キャンセル*");
        waiting = 0;
        text++;
    }
    if (strncmp(text, "_id", 3) != 0 || (text[3] != '\r' && text[3] != ' ' && text[3] != '\0'))
        return;
    add_history("コマンド: _id 点を指定:");
    waiting = !next_pick(&x, &y, &z);
    if (waiting)
        return;
    snprintf(point, sizeof point, "X = %.8f     Y = %.8f     Z = %.8f", x, y, z);
    add_history(point);
    record(point);
}

typedef int (*EnumWinProc)(int hwnd, int lparam);

int EnumWindows(EnumWinProc proc, int lparam)
{
    int hwnd;
    if (!proc(DESKTOP, lparam))
        return 0;
    if (drawing() != NULL)
        for (hwnd = FRAME; hwnd <= BAR; hwnd++)
            if (!proc(hwnd, lparam))
                return 0;
    return 1;
}

int GetWindowTextA(int hwnd, char *text, int cch)
{
    return copy_text(hwnd >= DESKTOP && hwnd <= HISTORY ? captions[hwnd] : "", text, cch);
}

int GetClassNameA(int hwnd, char *text, int cch)
{
    return copy_text(hwnd >= DESKTOP && hwnd <= HISTORY ? classes[hwnd] : "", text, cch);
}

/* 5 is the first child, 2 the next sibling. */
int GetWindow(int hwnd, int cmd)
{
    if (cmd == 5 && hwnd >= BAR && hwnd < COMMAND_LINE)
        return hwnd + 1;
    if (cmd == 2 && hwnd == COMMAND_LINE)
        return HISTORY;
    return 0;
}

intptr_t SendMessageA(int hwnd, int msg, int wparam, intptr_t lparam)
{
    const char *text = NULL;
    if (drawing() == NULL)
        return 0;
    if (hwnd == COMMAND_LINE)
        text = waiting ? "点を指定: " : "コマンド: ";
    else if (hwnd == HISTORY)
        text = history ? history : "";
    if (text != NULL && msg == WM_GETTEXTLENGTH)
        return (intptr_t)strlen(text);
    if (text != NULL && msg == WM_GETTEXT)
        return copy_text(text, (char *)lparam, wparam);
    if (hwnd == FRAME && msg == WM_COPYDATA) {
        uint32_t high = (uint32_t)((uint64_t)lparam >> 32);
        if (high == 0 || high == 0xFFFFFFFFu) {
            record("(WM_COPYDATA with a 32-bit address: unreadable in this 64-bit process)");
            return 0;
        }
        /* COPYDATA as a 64-bit process lays it out: dwData, cbData, then lpData at offset 8. */
        command(*(const char **)((const char *)lparam + 8));
        return 1;
    }
    return 0;
}

int PostMessageA(int hwnd, int msg, int wparam, int lparam)
{
    return 1;
}
