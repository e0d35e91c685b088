/* Stand-in for Windows' registry (advapi32.dll) under Mono: RegCreateKeyExA, RegSetValueExA and
   RegCloseKey, kept for real as folders. A key is a folder, named by its root (HKEY_CURRENT_USER, ...)
   and then the parts of its path, under the folder named by WINSETUP_REGISTRE (by default "registre"
   in the current folder). A value is a file named after it ("@" for the default value), holding its
   type's number on the first line and its data on the next. */
#include <errno.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define ERROR_PATH_NOT_FOUND 3
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_NOT_ENOUGH_MEMORY 8
#define ERROR_FILENAME_EXCED_RANGE 206
#define REG_DWORD 4
#define MAX_KEYS 256

static const char *roots[] = {"HKEY_CLASSES_ROOT", "HKEY_CURRENT_USER", "HKEY_LOCAL_MACHINE", "HKEY_USERS",
                              NULL, "HKEY_CURRENT_CONFIG"};

/* The folders of the keys handed out: handle n is keys[n - 1]. */
static char *keys[MAX_KEYS];

static int error_code(void)
{
    return errno == ENOENT || errno == ENOTDIR ? ERROR_PATH_NOT_FOUND : ERROR_ACCESS_DENIED;
}

/* The root's name of a predefined handle (0x80000000 and on), or NULL. */
static const char *root(int hKey)
{
    unsigned int n = (unsigned int)hKey - 0x80000000u;
    return n < sizeof roots / sizeof roots[0] ? roots[n] : NULL;
}

/* Writes the folder of a handle, then "/" and name, into path; returns a Windows error code. */
static int key_path(int hKey, const char *name, char *path)
{
    const char *store = getenv("WINSETUP_REGISTRE");
    int n = -1;

    if (hKey > 0 && hKey <= MAX_KEYS && keys[hKey - 1])
        n = snprintf(path, PATH_MAX, "%s/%s", keys[hKey - 1], name);
    else if (root(hKey))
        n = snprintf(path, PATH_MAX, "%s/%s/%s", store && *store ? store : "registre", root(hKey), name);
    return n < 0 ? ERROR_INVALID_HANDLE : n >= PATH_MAX ? ERROR_FILENAME_EXCED_RANGE : 0;
}

int RegCreateKeyExA(int hKey, const char *lpSubKey, int Reserved, const char *lpClass, int dwOptions,
                    int samDesired, int lpSecurityAttributes, int *phkResult, int *lpdwDisposition)
{
    char folder[PATH_MAX], *p;
    struct stat st;
    int n, res = key_path(hKey, lpSubKey ? lpSubKey : "", folder);

    if (res)
        return res;
    for (n = 0; n < MAX_KEYS && keys[n]; n++)
        ;
    if (n == MAX_KEYS)
        return ERROR_NOT_ENOUGH_MEMORY;
    if (lpdwDisposition) /* REG_OPENED_EXISTING_KEY or REG_CREATED_NEW_KEY */
        *lpdwDisposition = stat(folder, &st) == 0 ? 2 : 1;
    /* Each slash or backslash, and the end, closes one folder, made with those above it. */
    for (p = folder + 1; ; p++)
        if (*p == '/' || *p == '\\' || !*p) {
            char c = *p;
            *p = 0;
            if (mkdir(folder, 0777) != 0 && errno != EEXIST)
                return error_code();
            if (!c)
                break;
            *p = '/';
        }
    if (!(keys[n] = strdup(folder)))
        return ERROR_NOT_ENOUGH_MEMORY;
    *phkResult = n + 1;
    return 0;
}

int RegSetValueExA(int hKey, const char *lpValueName, int Reserved, int dwType, const unsigned char *lpData,
                   int cbData)
{
    char file[PATH_MAX];
    FILE *f;
    int res = key_path(hKey, lpValueName && *lpValueName ? lpValueName : "@", file);

    if (res)
        return res;
    if (!(f = fopen(file, "w")))
        return error_code();
    /* cbData counts characters, not the bytes of UTF-8: a string is kept up to its NUL. */
    if (dwType == REG_DWORD)
        fprintf(f, "%d\n%d\n", dwType, *(const int *)lpData);
    else
        fprintf(f, "%d\n%s\n", dwType, (const char *)lpData);
    return fclose(f) == 0 ? 0 : error_code();
}

int RegCloseKey(int hKey)
{
    if (hKey > 0 && hKey <= MAX_KEYS && keys[hKey - 1]) {
        free(keys[hKey - 1]);
        keys[hKey - 1] = NULL;
        return 0;
    }
    return root(hKey) ? 0 : ERROR_INVALID_HANDLE;
}
