/*
 * Stand-in for the Windows calls the project declares (gdi32 AddFontResourceExA,
 * RemoveFontResourceExA; user32 SendMessageA, GetForegroundWindow, GetWindowRect, SetWindowPos),
 * built into libmidanornative.so and reached from Mono through the <dllmap> entries of
 * ixneBex.dll.config and lorviZa.dll.config.
 *
 * Fonts: a font file added is listed (with a count, as Windows counts repeated adds) until it is
 * removed as often; a file that does not exist is not added. Paths are compared as Windows does:
 * without regard to case, "\" and "/" alike. Windows: there is no window here, so there is no
 * foreground window and the window calls fail.
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>
#include <pthread.h>

typedef struct font_entry {
    char *path;
    int count;
    struct font_entry *next;
} font_entry;

static font_entry *fonts = NULL;
static pthread_mutex_t fonts_lock = PTHREAD_MUTEX_INITIALIZER;

static char *unix_path(const char *path)
{
    char *copy = strdup(path);
    for (char *p = copy; *p; p++)
        if (*p == '\\')
            *p = '/';
    return copy;
}

static font_entry *find_font(const char *path)
{
    char *wanted = unix_path(path);
    font_entry *e;
    for (e = fonts; e != NULL; e = e->next)
        if (strcasecmp(e->path, wanted) == 0)
            break;
    free(wanted);
    return e;
}

/* Returns the number of fonts added (1 per file here), 0 when the file is missing. */
int AddFontResourceExA(const char *name, uint32_t flags, void *reserved)
{
    char *file;
    int exists;
    font_entry *e;

    if (name == NULL)
        return 0;
    file = unix_path(name);
    exists = access(file, R_OK) == 0;
    if (!exists) {
        free(file);
        return 0;
    }
    pthread_mutex_lock(&fonts_lock);
    e = find_font(file);
    if (e == NULL) {
        e = calloc(1, sizeof(font_entry));
        e->path = file;
        e->next = fonts;
        fonts = e;
    } else {
        free(file);
    }
    e->count++;
    pthread_mutex_unlock(&fonts_lock);
    return 1;
}

/* Nonzero when the font was listed; the entry goes when it was removed as often as added. */
long RemoveFontResourceExA(const char *name, uint32_t flags, void *reserved)
{
    font_entry *e, **link;
    long result = 0;

    if (name == NULL)
        return 0;
    pthread_mutex_lock(&fonts_lock);
    e = find_font(name);
    if (e != NULL) {
        result = 1;
        if (--e->count == 0) {
            for (link = &fonts; *link != e; link = &(*link)->next)
                ;
            *link = e->next;
            free(e->path);
            free(e);
        }
    }
    pthread_mutex_unlock(&fonts_lock);
    return result;
}

/* No window receives messages (a broadcast such as WM_FONTCHANGE reaches nobody). */
intptr_t SendMessageA(void *hwnd, uint32_t msg, uintptr_t wParam, intptr_t lParam)
{
    return 0;
}

void *GetForegroundWindow(void)
{
    return NULL;
}

int GetWindowRect(void *hwnd, int32_t *rect)
{
    return 0;
}

int SetWindowPos(void *hwnd, void *insertAfter, int x, int y, int cx, int cy, uint32_t flags)
{
    return 0;
}
