/* Stand-in for the nine Windows named-pipe calls of kernel32 that VbCustomPipeLib declares.
 * Not Windows: a pipe \\.\pipe\NAME is a Unix-domain stream socket NAME in $TMPDIR (else /tmp),
 * served while its server holds an abstract socket named after that path. Each call leaves
 * errno 0 on success and the Windows error code on failure, as Err.LastDllError reads it.
 * Build: gcc -shared -fPIC -o libkernel32.so kernel32.c */
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/ioctl.h>
#include <sys/socket.h>
#include <sys/un.h>
#include <linux/sockios.h>

#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_NO_DATA 232
#define ERROR_PIPE_NOT_CONNECTED 233
#define MAX_HANDLES 1024

/* For a server handle (its listening socket): its lock, its connected client (-1 for none) and
 * its path. */
static struct { int served, lock, client; char path[sizeof(((struct sockaddr_un *)0)->sun_path)]; } servers[MAX_HANDLES];

static int fail(int code) { errno = code; return 0; }
static int done(int result) { errno = 0; return result; }

static void pipe_address(const char *name, struct sockaddr_un *addr)
{
    const char *dir = getenv("TMPDIR"), *base = strrchr(name, '\\');
    memset(addr, 0, sizeof *addr);
    addr->sun_family = AF_UNIX;
    snprintf(addr->sun_path, sizeof addr->sun_path, "%s/%s", dir && *dir ? dir : "/tmp", base ? base + 1 : name);
}

static int is_server(int h)
{
    return h >= 0 && h < MAX_HANDLES && servers[h].served;
}

/* The socket that carries data: a server's connected client, or the handle itself. */
static int data_socket(int h)
{
    return is_server(h) && servers[h].client >= 0 ? servers[h].client : h;
}

int CreateNamedPipeA(const char *name, int openMode, int pipeMode, int maxInstances,
                     int outBufferSize, int inBufferSize, int defaultTimeOut, void *security)
{
    struct sockaddr_un addr, lockAddr = { .sun_family = AF_UNIX };
    int lock = socket(AF_UNIX, SOCK_STREAM, 0), h;
    pipe_address(name, &addr);
    /* The lock lives in the abstract namespace, so it is freed when its process ends. */
    strncpy(lockAddr.sun_path + 1, addr.sun_path, sizeof lockAddr.sun_path - 2);
    if (bind(lock, (struct sockaddr *)&lockAddr, sizeof lockAddr) != 0) {
        close(lock);
        errno = ERROR_ACCESS_DENIED;
        return -1;
    }
    unlink(addr.sun_path);
    h = socket(AF_UNIX, SOCK_STREAM, 0);
    if (h >= MAX_HANDLES || bind(h, (struct sockaddr *)&addr, sizeof addr) != 0 || listen(h, 1) != 0) {
        close(h);
        close(lock);
        errno = ERROR_ACCESS_DENIED;
        return -1;
    }
    servers[h].served = 1;
    servers[h].lock = lock;
    servers[h].client = -1;
    strcpy(servers[h].path, addr.sun_path);
    return done(h);
}

int ConnectNamedPipe(int h, void *overlapped)
{
    if (!is_server(h))
        return fail(ERROR_INVALID_HANDLE);
    while ((servers[h].client = accept(h, NULL, NULL)) < 0 && errno == EINTR)
        ;
    return servers[h].client >= 0 ? done(1) : fail(ERROR_PIPE_NOT_CONNECTED);
}

int DisconnectNamedPipe(int h)
{
    if (!is_server(h) || servers[h].client < 0)
        return fail(ERROR_PIPE_NOT_CONNECTED);
    close(servers[h].client);
    servers[h].client = -1;
    return done(1);
}

/* Waits until the reader has taken every byte written. */
int FlushFileBuffers(int h)
{
    int queued = 0;
    while (ioctl(data_socket(h), SIOCOUTQ, &queued) == 0 && queued > 0)
        usleep(1000);
    return done(1);
}

int CreateFileA(const char *name, int access, int shareMode, void *security,
                int creationDisposition, int flagsAndAttributes, void *templateFile)
{
    struct sockaddr_un addr;
    int h = socket(AF_UNIX, SOCK_STREAM, 0);
    pipe_address(name, &addr);
    if (connect(h, (struct sockaddr *)&addr, sizeof addr) != 0) {
        close(h);
        errno = ERROR_FILE_NOT_FOUND;
        return -1;
    }
    return done(h);
}

int PeekNamedPipe(int h, void *buffer, int bufferSize, int *bytesRead, int *totalBytesAvail,
                  int *bytesLeftThisMessage)
{
    char probe;
    int s = data_socket(h), waiting = 0;
    ssize_t got = recv(s, bufferSize > 0 ? buffer : &probe, bufferSize > 0 ? bufferSize : 1,
                       MSG_PEEK | MSG_DONTWAIT);
    if (got == 0 || (got < 0 && errno != EAGAIN))
        return fail(ERROR_PIPE_NOT_CONNECTED);
    ioctl(s, FIONREAD, &waiting);
    if (bytesRead)
        *bytesRead = got > 0 && bufferSize > 0 ? (int)got : 0;
    if (totalBytesAvail)
        *totalBytesAvail = waiting;
    if (bytesLeftThisMessage)
        *bytesLeftThisMessage = 0;
    return done(1);
}

int ReadFile(int h, void *buffer, int count, int *bytesRead, void *overlapped)
{
    int total = 0;
    ssize_t got;
    while (total < count && ((got = recv(data_socket(h), (char *)buffer + total, count - total, 0)) > 0 || (got < 0 && errno == EINTR)))
        total += got > 0 ? got : 0;
    *bytesRead = total;
    return total == count ? done(1) : fail(ERROR_PIPE_NOT_CONNECTED);
}

int WriteFile(int h, const void *buffer, int count, int *bytesWritten, void *overlapped)
{
    int total = 0;
    ssize_t sent;
    while (total < count && ((sent = send(data_socket(h), (const char *)buffer + total, count - total, MSG_NOSIGNAL)) > 0 || (sent < 0 && errno == EINTR)))
        total += sent > 0 ? sent : 0;
    *bytesWritten = total;
    return total == count ? done(1) : fail(ERROR_NO_DATA);
}

int CloseHandle(int h)
{
    if (is_server(h)) {
        DisconnectNamedPipe(h);
        unlink(servers[h].path);
        close(servers[h].lock);
        servers[h].served = 0;
    }
    return close(h) == 0 ? done(1) : fail(ERROR_INVALID_HANDLE);
}
