/*
 * Stand-in for the Windows shell, for Autoplay Repair under Mono on Linux.
 *
 * It holds just the seven functions modMain declares from shell32.dll, user32.dll and kernel32.dll.
 * Built as libshell32.so, with libuser32.so, libUser32.so and libkernel32.so as links to it, it is
 * found through LD_LIBRARY_PATH. Icons are blank libgdiplus bitmaps, which Mono's Icon.FromHandle
 * takes as an HICON. Paths arrive with backslashes.
 *
 * A stand-in module (System32\shell32.dll under stubs/Windows) is a text file: an "Icons=N" line
 * near its top says how many icons it holds, and "ID=text" lines are its string table.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

extern int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
extern int GdipDisposeImage(void *image);

#define PixelFormat32bppARGB 0x26200A
#define SHGFI_SMALLICON 0x1
#define SHGFI_ICON 0x100

typedef struct {
    int cbSize, fMask, hwnd;
    const char *lpVerb, *lpFile, *lpParameters, *lpDirectory;
    int nShow, hInstApp, lpIDList;
    const char *lpClass;
    int hkeyClass, dwHotKey, hIcon, hProcess;
} SHELLEXECUTEINFO;

typedef struct {
    void *hIcon;
    int iIcon, dwAttributes;
    const char *szDisplayName, *szTypeName;
} SHFILEINFO;

static void unix_path(const char *in, char *out, size_t size)
{
    size_t i;
    for (i = 0; in && in[i] && i + 1 < size; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static void *blank_icon(int size)
{
    void *bitmap = NULL;
    GdipCreateBitmapFromScan0(size, size, 0, PixelFormat32bppARGB, NULL, &bitmap);
    return bitmap;
}

/* A stand-in module holds as many icons as it says, any other existing file one, a folder or a
 * missing file none. */
static int icon_count(const char *path)
{
    struct stat st;
    char line[512];
    int count = 1, n;
    FILE *f;

    if (stat(path, &st) != 0 || S_ISDIR(st.st_mode) || !(f = fopen(path, "r")))
        return 0;
    for (n = 0; n < 8 && fgets(line, sizeof line, f); n++)
        if (strncmp(line, "Icons=", 6) == 0) {
            count = atoi(line + 6);
            break;
        }
    fclose(f);
    return count;
}

/* A positive index is a position, a negative one a resource ID from 1 to the count. */
int ExtractIconEx(const char *file, int index, void **large, void **small, int icons)
{
    char path[4096];
    int count, done = 0;

    unix_path(file, path, sizeof path);
    count = icon_count(path);
    for (; done < icons; done++, index += index < 0 ? -1 : 1) {
        if (index >= 0 ? index >= count : -index > count)
            break;
        if (large)
            large[done] = blank_icon(32);
        if (small)
            small[done] = blank_icon(16);
    }
    return done;
}

int DestroyIcon(void *icon)
{
    if (icon)
        GdipDisposeImage(icon);
    return 1;
}

void *SHGetFileInfo(const char *file, int attributes, SHFILEINFO *info, int size, int flags)
{
    char path[4096];
    struct stat st;

    unix_path(file, path, sizeof path);
    if (stat(path, &st) != 0 || !(flags & SHGFI_ICON))
        return NULL;
    info->hIcon = blank_icon(flags & SHGFI_SMALLICON ? 16 : 32);
    return (void *)1;
}

int ShellExecuteEx(SHELLEXECUTEINFO *info)
{
    char path[4096];

    unix_path(info->lpFile, path, sizeof path);
    printf("%s %s\n", info->lpVerb ? info->lpVerb : "open", path);
    fflush(stdout);
    return 1;
}

/* A module handle is its place in this table plus one, so it fits the Integer the caller keeps.
 * A module stays loaded until FreeLibrary has been called as often as LoadLibraryA. */
static char *modules[256];
static int loads[256];

int LoadLibraryA(const char *file)
{
    char path[4096];
    struct stat st;
    int i, free_slot = -1;

    unix_path(file, path, sizeof path);
    if (stat(path, &st) != 0)
        return 0;
    for (i = 0; i < 256; i++)
        if (modules[i] && strcmp(modules[i], path) == 0) {
            loads[i]++;
            return i + 1;
        } else if (!modules[i] && free_slot < 0)
            free_slot = i;
    if (free_slot < 0)
        return 0;
    modules[free_slot] = strdup(path);
    loads[free_slot] = 1;
    return free_slot + 1;
}

int FreeLibrary(int module)
{
    if (module < 1 || module > 256 || !modules[module - 1])
        return 0;
    if (--loads[module - 1] == 0) {
        free(modules[module - 1]);
        modules[module - 1] = NULL;
    }
    return 1;
}

int LoadStringA(int module, unsigned int id, char *buffer, int size)
{
    char line[1024], key[16];
    int length = 0;
    size_t keylen;
    FILE *f;

    if (module < 1 || module > 256 || !modules[module - 1] || size < 1 || !(f = fopen(modules[module - 1], "r")))
        return 0;
    keylen = (size_t)snprintf(key, sizeof key, "%u=", id);
    while (fgets(line, sizeof line, f))
        if (strncmp(line, key, keylen) == 0) {
            line[strcspn(line, "\r\n")] = 0;
            strncpy(buffer, line + keylen, (size_t)size - 1);
            buffer[size - 1] = 0;
            length = (int)strlen(buffer);
            break;
        }
    fclose(f);
    return length;
}
