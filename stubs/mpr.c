/*
 * Stand-in for the Windows mpr.dll (network connections) under Mono (Linux and other
 * non-Windows systems).
 *
 * Mono has no mpr.dll; AutoLogGetter.exe.config (from stubs/AutoLogGetter.mono.config, used by
 * non-Windows builds only) maps "mpr.dll" to this library. It provides only the two calls that
 * src/Module1.vb declares, under their ANSI names:
 *   WNetAddConnection2A: succeeds (0) when the remote name is an existing folder, read the way
 *     MONO_IOMAP=all reads paths (backslashes become slashes, so \\tmp\share is /tmp/share),
 *     and returns ERROR_BAD_NET_NAME (67) otherwise. No connection is really made, and the
 *     user name and password are not looked at.
 *   WNetCancelConnection2A: returns 0 for a name that WNetAddConnection2A connected (and not
 *     yet cancelled) and ERROR_NOT_CONNECTED (2250) otherwise.
 * Strings arrive as UTF-8, Mono's ANSI encoding off Windows.
 */
#define _POSIX_C_SOURCE 200809L /* strdup */
#include <pthread.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

#define ERROR_BAD_NET_NAME 67
#define ERROR_NOT_CONNECTED 2250

/* NETRESOURCEA, laid out as Module1.vb's NETRESOURCE structure. */
typedef struct {
    unsigned int dwScope, dwType, dwDisplayType, dwUsage;
    const char *lpLocalName, *lpRemoteName, *lpComment, *lpProvider;
} NETRESOURCEA;

/* Names connected and not yet cancelled, one entry per successful call. */
static char **connected;
static size_t n_connected;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

/* The path with every backslash turned into a slash, as MONO_IOMAP=all does; the caller frees. */
static char *unix_path(const char *name)
{
    char *p, *path = strdup(name);

    for (p = path; p && *p; p++)
        if (*p == '\\')
            *p = '/';
    return path;
}

unsigned int WNetAddConnection2A(const NETRESOURCEA *nr, const char *password,
                                 const char *user, unsigned int flags)
{
    struct stat st;
    char *path, **grown;
    int is_dir;

    (void)password;
    (void)user;
    (void)flags;
    if (!nr || !nr->lpRemoteName || !(path = unix_path(nr->lpRemoteName)))
        return ERROR_BAD_NET_NAME;
    is_dir = stat(path, &st) == 0 && S_ISDIR(st.st_mode);
    free(path);
    if (!is_dir)
        return ERROR_BAD_NET_NAME;

    pthread_mutex_lock(&lock);
    grown = realloc(connected, (n_connected + 1) * sizeof *connected);
    if (grown) {
        connected = grown;
        if ((connected[n_connected] = strdup(nr->lpRemoteName)))
            n_connected++;
    }
    pthread_mutex_unlock(&lock);
    return 0;
}

unsigned int WNetCancelConnection2A(const char *name, unsigned int flags, int force)
{
    unsigned int ret = ERROR_NOT_CONNECTED;
    size_t i;

    (void)flags;
    (void)force;
    if (!name)
        return ret;
    pthread_mutex_lock(&lock);
    for (i = 0; i < n_connected; i++) {
        /* Windows compares connection names without regard to case. */
        if (strcasecmp(connected[i], name) == 0) {
            free(connected[i]);
            connected[i] = connected[--n_connected];
            ret = 0;
            break;
        }
    }
    pthread_mutex_unlock(&lock);
    return ret;
}
