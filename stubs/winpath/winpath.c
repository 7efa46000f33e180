/* Stand-in for Windows' path handling, for the converter run under Mono on Linux.
 * The code builds every path with "\" (relative ones like "FFMPEG\ffmpeg.exe" too). Preloaded,
 * this library turns each "\" into "/" in the path given to the libc file calls that Mono and the
 * external programs use, and mkdir of such a path makes the missing parent folders, as
 * Directory.CreateDirectory does on Windows (Mono sees "a\b\c" as one name and asks for it alone).
 * LD_PRELOAD is inherited, so the programs the converter starts get the same mapping. A new .exe
 * file is made runnable, as Windows runs any .exe.
 * It also stands in for Windows' ShellExecute (Process.Start of a folder, a document or a web
 * address opens it with the desktop's program): Mono 6.8 runs the name as a program, and its
 * xdg-open fallback is never reached (it keeps the first try's FALSE). So, in Mono, a name that
 * its program check (access R_OK, access X_OK, stat; then access X_OK, stat) finds no program is
 * shown as one, and exec of it runs "xdg-open name" (xdg-open found on PATH) instead.
 * A folder is listed by name, as Windows lists it (NTFS keeps its entries in that order; Linux
 * gives them in no order): the entries are read whole at the first read and handed out sorted.
 * Build: gcc -shared -fPIC -O2 -o winpath.so winpath.c -ldl
 * Use:   LD_PRELOAD=/full/path/winpath.so mono FFMPEG.exe
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <pthread.h>
#include <spawn.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/statfs.h>
#include <sys/statvfs.h>
#include <sys/time.h>
#include <unistd.h>
#include <utime.h>

int __open_2(const char *, int);
int __open64_2(const char *, int);
int __openat_2(int, const char *, int);
int __openat64_2(int, const char *, int);
char *__realpath_chk(const char *, char *, size_t);

/* The real libc functions, found once at load time (Mono calls execve in a forked child, where
 * looking symbols up could block) and otherwise on first use. */
#define ALL(X) X(open) X(open64) X(__open_2) X(__open64_2) X(openat) X(openat64) X(__openat_2) \
    X(__openat64_2) X(creat) X(creat64) X(fopen) X(fopen64) X(freopen) X(freopen64) X(stat) \
    X(stat64) X(lstat) X(lstat64) X(fstatat) X(fstatat64) X(statx) X(access) X(faccessat) \
    X(euidaccess) X(mkdir) X(mkdirat) X(rmdir) X(unlink) X(unlinkat) X(remove) X(rename) \
    X(renameat) X(link) X(symlink) X(readlink) X(opendir) X(chdir) X(realpath) X(__realpath_chk) \
    X(truncate) X(truncate64) X(utime) X(utimes) X(utimensat) X(chmod) X(chown) X(lchown) \
    X(statfs) X(statvfs) X(mkstemp) X(mkstemp64) X(execve) X(execv) X(execvp) X(posix_spawn) \
    X(posix_spawnp) X(execvpe) X(readdir64) X(closedir) X(rewinddir)
#define PTR(n) static __typeof__(n) *r_##n;
ALL(PTR)
#define R(n) ({ if (!r_##n) r_##n = dlsym(RTLD_NEXT, #n); r_##n; })
__attribute__((constructor)) static void winpath_init(void)
{
#define SYM(n) R(n);
    ALL(SYM)
}

/* p with every "\" made "/" (in b), or p itself when it has none. */
static const char *wp(const char *p, char *b)
{
    size_t i, n;
    if (!p || !strchr(p, '\\') || (n = strlen(p)) >= PATH_MAX) return p;
    for (i = 0; i <= n; i++) b[i] = p[i] == '\\' ? '/' : p[i];
    return b;
}

/* A new .exe file can be run, as Windows runs any .exe by its name. */
static int exe(const char *p) { size_t n = strlen(p); return n > 4 && !strcasecmp(p + n - 4, ".exe"); }

/* F: a function whose path is argument p; the body calls R(name) with p mapped. */
#define F(ret, name, params, args) \
    ret name params { char b[PATH_MAX]; p = wp(p, b); return R(name) args; }
#define MODE va_list a; mode_t m = 0; if (f & (O_CREAT | O_TMPFILE)) { va_start(a, f); \
    m = va_arg(a, mode_t); va_end(a); if (exe(p)) m |= 0111; }

int open(const char *p, int f, ...) { char b[PATH_MAX]; MODE return R(open)(wp(p, b), f, m); }
int open64(const char *p, int f, ...) { char b[PATH_MAX]; MODE return R(open64)(wp(p, b), f, m); }
int openat(int d, const char *p, int f, ...)
{ char b[PATH_MAX]; MODE return R(openat)(d, wp(p, b), f, m); }
int openat64(int d, const char *p, int f, ...)
{ char b[PATH_MAX]; MODE return R(openat64)(d, wp(p, b), f, m); }
F(int, __open_2, (const char *p, int f), (p, f))
F(int, __open64_2, (const char *p, int f), (p, f))
F(int, __openat_2, (int d, const char *p, int f), (d, p, f))
F(int, __openat64_2, (int d, const char *p, int f), (d, p, f))
F(int, creat, (const char *p, mode_t m), (p, m))
F(int, creat64, (const char *p, mode_t m), (p, m))
F(FILE *, fopen, (const char *p, const char *m), (p, m))
F(FILE *, fopen64, (const char *p, const char *m), (p, m))
F(FILE *, freopen, (const char *p, const char *m, FILE *s), (p, m, s))
F(FILE *, freopen64, (const char *p, const char *m, FILE *s), (p, m, s))
F(int, stat64, (const char *p, struct stat64 *s), (p, s))
F(int, lstat, (const char *p, struct stat *s), (p, s))
F(int, lstat64, (const char *p, struct stat64 *s), (p, s))
F(int, fstatat, (int d, const char *p, struct stat *s, int f), (d, p, s, f))
F(int, fstatat64, (int d, const char *p, struct stat64 *s, int f), (d, p, s, f))
F(int, statx, (int d, const char *p, int f, unsigned int k, struct statx *s), (d, p, f, k, s))
/* Programs built against glibc before 2.33 call these instead of stat/lstat/fstatat. */
int __xstat(int v, const char *p, struct stat *s) { return stat(p, s); }
int __xstat64(int v, const char *p, struct stat64 *s) { return stat64(p, s); }
int __lxstat(int v, const char *p, struct stat *s) { return lstat(p, s); }
int __lxstat64(int v, const char *p, struct stat64 *s) { return lstat64(p, s); }
int __fxstatat(int v, int d, const char *p, struct stat *s, int f) { return fstatat(d, p, s, f); }
int __fxstatat64(int v, int d, const char *p, struct stat64 *s, int f)
{ return fstatat64(d, p, s, f); }
F(int, euidaccess, (const char *p, int m), (p, m))
F(int, faccessat, (int d, const char *p, int m, int f), (d, p, m, f))
F(int, mkdirat, (int d, const char *p, mode_t m), (d, p, m))
F(int, rmdir, (const char *p), (p))
F(int, unlink, (const char *p), (p))
F(int, unlinkat, (int d, const char *p, int f), (d, p, f))
F(int, remove, (const char *p), (p))
F(ssize_t, readlink, (const char *restrict p, char *restrict o, size_t n), (p, o, n))
F(DIR *, opendir, (const char *p), (p))
F(int, chdir, (const char *p), (p))
F(char *, realpath, (const char *restrict p, char *restrict o), (p, o))
F(char *, __realpath_chk, (const char *p, char *o, size_t n), (p, o, n))
F(int, truncate, (const char *p, off_t n), (p, n))
F(int, truncate64, (const char *p, off64_t n), (p, n))
F(int, utime, (const char *p, const struct utimbuf *t), (p, t))
F(int, utimes, (const char *p, const struct timeval t[2]), (p, t))
F(int, utimensat, (int d, const char *p, const struct timespec t[2], int f), (d, p, t, f))
F(int, chmod, (const char *p, mode_t m), (p, m))
F(int, chown, (const char *p, uid_t u, gid_t g), (p, u, g))
F(int, lchown, (const char *p, uid_t u, gid_t g), (p, u, g))
F(int, statfs, (const char *p, struct statfs *s), (p, s))
F(int, statvfs, (const char *restrict p, struct statvfs *restrict s), (p, s))
F(int, execv, (const char *p, char *const v[]), (p, v))
F(int, execvp, (const char *p, char *const v[]), (p, v))
F(int, posix_spawn, (pid_t *restrict i, const char *restrict p,
    const posix_spawn_file_actions_t *a, const posix_spawnattr_t *restrict t,
    char *const v[restrict], char *const e[restrict]), (i, p, a, t, v, e))
F(int, posix_spawnp, (pid_t *restrict i, const char *restrict p,
    const posix_spawn_file_actions_t *a, const posix_spawnattr_t *restrict t,
    char *const v[restrict], char *const e[restrict]), (i, p, a, t, v, e))

/* ShellExecute (see top): sh is the name Mono's check is on in this thread, sr that its R_OK
 * was the last access, sn how many stats of it still show a program, sx that exec hands it on. */
static __thread char sh[PATH_MAX];
static __thread int sr, sn, sx;
int access(const char *p, int m)
{
    char b[PATH_MAX];
    struct stat s;
    int r = sr;
    p = wp(p, b);
    sr = 0;
    if (m == R_OK && !strncmp(program_invocation_short_name, "mono", 4) && strlen(p) < PATH_MAX)
        { strcpy(sh, p); sr = 1; sn = sx = 0; }
    else if (m == X_OK && (r || sn) && !strcmp(p, sh)) {
        if (sn) return 0;
        if (R(stat)(p, &s) ? strstr(p, "://") != NULL : S_ISDIR(s.st_mode)
            || (S_ISREG(s.st_mode) && R(access)(p, X_OK))) { sn = 2; sx = 1; return 0; }
    }
    return R(access)(p, m);
}
int stat(const char *p, struct stat *s)
{
    char b[PATH_MAX];
    p = wp(p, b);
    if (!sn || strcmp(p, sh)) return R(stat)(p, s);
    sn--;
    if (R(stat)(p, s)) memset(s, 0, sizeof *s);
    s->st_mode = S_IFREG | 0755;
    return 0;
}
int execve(const char *p, char *const v[], char *const e[])
{
    char b[PATH_MAX], *o[3] = { "xdg-open", NULL, NULL }, *u;
    p = wp(p, b);
    if (!sx || strcmp(p, sh)) return R(execve)(p, v, e);
    o[1] = (u = strstr(sh, "://")) ? u : sh;
    while (u && o[1] > sh && o[1][-1] != '/') o[1]--;
    return R(execvpe)(o[0], o, e);
}

/* Two paths. */
int rename(const char *p, const char *q)
{ char b[PATH_MAX], c[PATH_MAX]; return R(rename)(wp(p, b), wp(q, c)); }
int renameat(int d, const char *p, int e, const char *q)
{ char b[PATH_MAX], c[PATH_MAX]; return R(renameat)(d, wp(p, b), e, wp(q, c)); }
int link(const char *p, const char *q)
{ char b[PATH_MAX], c[PATH_MAX]; return R(link)(wp(p, b), wp(q, c)); }
int symlink(const char *p, const char *q)
{ char b[PATH_MAX], c[PATH_MAX]; return R(symlink)(wp(p, b), wp(q, c)); }

/* Temp-file templates: the "XXXXXX" that libc fills in is copied back into the caller's one. */
#define TMP(name) int name(char *t) { char b[PATH_MAX]; int r; size_t n; \
    if (wp(t, b) != b) return R(name)(t); \
    r = R(name)(b); n = strlen(t); if (n >= 6) memcpy(t + n - 6, b + n - 6, 6); return r; }
TMP(mkstemp)
TMP(mkstemp64)

/* mkdir of a "\" path makes its missing parents first. */
int mkdir(const char *p, mode_t m)
{
    char b[PATH_MAX], *s;
    if (wp(p, b) != b) return R(mkdir)(p, m);
    for (s = b + 1; *s; s++)
        if (*s == '/' && s[-1] != '/') { *s = 0; R(mkdir)(b, m); *s = '/'; }
    return R(mkdir)(b, m);
}

/* The sorted entries of each open folder, made at its first read, dropped when it is closed. */
struct listing { DIR *d; struct dirent64 *e; size_t n, i; struct listing *next; };
static struct listing *listings;
static pthread_mutex_t listings_lock = PTHREAD_MUTEX_INITIALIZER;

static int by_name(const void *a, const void *b)
{ return strcasecmp(((const struct dirent64 *)a)->d_name, ((const struct dirent64 *)b)->d_name); }

static void drop(DIR *d)
{
    struct listing **l, *f = NULL;
    pthread_mutex_lock(&listings_lock);
    for (l = &listings; *l; l = &(*l)->next)
        if ((*l)->d == d) { f = *l; *l = f->next; break; }
    pthread_mutex_unlock(&listings_lock);
    if (f) free(f->e);
    free(f);
}

struct dirent64 *readdir64(DIR *d)
{
    struct listing *l;
    struct dirent64 *x;
    pthread_mutex_lock(&listings_lock);
    for (l = listings; l && l->d != d; l = l->next) ;
    pthread_mutex_unlock(&listings_lock);
    if (!l) {
        l = calloc(1, sizeof *l);
        l->d = d;
        while ((x = R(readdir64)(d))) {
            if (!(l->n & (l->n + 1))) l->e = realloc(l->e, (2 * l->n + 1) * sizeof *l->e);
            memcpy(&l->e[l->n++], x, sizeof *x);
        }
        qsort(l->e, l->n, sizeof *l->e, by_name);
        pthread_mutex_lock(&listings_lock);
        l->next = listings;
        listings = l;
        pthread_mutex_unlock(&listings_lock);
    }
    return l->i < l->n ? &l->e[l->i++] : NULL;
}
struct dirent *readdir(DIR *d) { return (struct dirent *)readdir64(d); }
static int next_into(DIR *d, void *e, void **r)
{ struct dirent64 *x = readdir64(d); *r = x ? memcpy(e, x, sizeof *x) : NULL; return 0; }
int readdir64_r(DIR *d, struct dirent64 *e, struct dirent64 **r) { return next_into(d, e, (void **)r); }
int readdir_r(DIR *d, struct dirent *e, struct dirent **r) { return next_into(d, e, (void **)r); }
void rewinddir(DIR *d) { drop(d); R(rewinddir)(d); }
int closedir(DIR *d) { drop(d); return R(closedir)(d); }
