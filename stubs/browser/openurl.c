/*
 * Part of the browser stand-in, for Mono 6.8 on Linux, preloaded into the programs by run.sh
 * (LD_PRELOAD). Process.Start(URL) and Process.Start(document) should open the URL or document
 * with the desktop's handler, but this Mono never starts xdg-open: it first looks for the URL or
 * document as a program, and once that fails it gives up before running its handler. So this
 * library answers that look-up for http and https URLs and for documents (regular files without
 * execute permission) as if they were programs, and turns the start of such a "program" into
 * "xdg-open URL-or-document" (on PATH: the recording stand-in beside this file). Everything else
 * passes through unchanged.
 * Built by build.sh: gcc -shared -fPIC -o bin/libopenurl.so openurl.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

/* The URL inside a path such as "/current/dir/http://host/page", or NULL. */
static const char *url_in(const char *path)
{
    const char *url;
    if (path == NULL)
        return NULL;
    if ((url = strstr(path, "/http://")) != NULL || (url = strstr(path, "/https://")) != NULL)
        return url + 1;
    return NULL;
}

static void fake_program(struct stat *buf)
{
    memset(buf, 0, sizeof *buf);
    buf->st_mode = S_IFREG | 0755;
}

/* A regular file that exists but may not be executed: a document to open. */
static int is_document(const char *path)
{
    struct stat file;
    return stat(path, &file) == 0 && S_ISREG(file.st_mode) && (file.st_mode & 0111) == 0;
}

int access(const char *path, int mode)
{
    static int (*real)(const char *, int);
    if (url_in(path) || (mode == X_OK && is_document(path)))
        return 0;
    if (!real)
        real = (int (*)(const char *, int))dlsym(RTLD_NEXT, "access");
    return real(path, mode);
}

int stat(const char *path, struct stat *buf)
{
    static int (*real)(const char *, struct stat *);
    if (url_in(path))
    {
        fake_program(buf);
        return 0;
    }
    if (!real)
        real = (int (*)(const char *, struct stat *))dlsym(RTLD_NEXT, "stat");
    return real(path, buf);
}

int execve(const char *path, char *const argv[], char *const envp[])
{
    static int (*real)(const char *, char *const[], char *const[]);
    const char *url = url_in(path);
    if (!real)
        real = (int (*)(const char *, char *const[], char *const[]))dlsym(RTLD_NEXT, "execve");
    if (url == NULL && is_document(path))
        url = path;
    if (url != NULL)
    {
        char *const open[] = { "xdg-open", (char *)url, NULL };
        environ = (char **)envp;
        return execvp("xdg-open", open);
    }
    return real(path, argv, envp);
}
