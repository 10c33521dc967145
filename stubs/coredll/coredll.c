/*
 * Stand-in for Windows CE's coredll on a Linux host: only the calls GALBERA and IxroVex make.
 *   QueryPerformanceCounter/Frequency: CLOCK_MONOTONIC in microseconds.
 *   SystemParametersInfo: names the platform "Desktop" (no Windows CE platform, no maker).
 *   LocalAlloc/LocalFree: the C heap. ShellExecuteEx: starts lpFile as a process.
 *   CreateMsgQueue/ReadMsgQueue/CloseMsgQueue, RequestPowerNotifications/StopPowerNotifications:
 *   each line written to the named pipe $COREDLL_POWER (default /tmp/coredll-power), such as
 *   "suspend", "resuming" or "on", becomes one power broadcast in the queue.
 */
#define _GNU_SOURCE
#include <errno.h>
#include <fcntl.h>
#include <poll.h>
#include <pthread.h>
#include <spawn.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <time.h>
#include <unistd.h>

extern char **environ;

typedef uint32_t DWORD;
typedef uint16_t WCHAR;

/* ---- Timer ---- */

int QueryPerformanceFrequency(int64_t *frequency)
{
  *frequency = 1000000;
  return 1;
}

int QueryPerformanceCounter(int64_t *count)
{
  struct timespec ts;
  clock_gettime(CLOCK_MONOTONIC, &ts);
  *count = (int64_t)ts.tv_sec * 1000000 + ts.tv_nsec / 1000;
  return 1;
}

/* ---- System parameters ---- */

#define SPI_GETPLATFORMTYPE 257
#define SPI_GETOEMINFO 258

/* SPI_GETPLATFORMTYPE comes from a VB Declare: an ANSI buffer of uiParam characters.
   SPI_GETOEMINFO comes from IxroVex: a UTF-16 buffer of uiParam bytes. */
int SystemParametersInfo(int uiAction, int uiParam, void *pvParam, int fWinIni)
{
  static const char name[] = "Desktop";
  (void)fWinIni;
  if (uiAction == SPI_GETPLATFORMTYPE && uiParam > 0) {
    char *s = pvParam;
    strncpy(s, name, (size_t)uiParam);
    s[uiParam - 1] = 0;
    return 1;
  }
  if (uiAction == SPI_GETOEMINFO && uiParam >= 2) {
    WCHAR *w = pvParam;
    int n = uiParam / 2 - 1, i;
    for (i = 0; i < n && name[i]; i++) w[i] = (WCHAR)name[i];
    w[i] = 0;
    return 1;
  }
  return 0;
}

/* ---- Local memory ---- */

#define LMEM_ZEROINIT 0x40

void *LocalAlloc(int flags, int size)
{
  return (flags & LMEM_ZEROINIT) ? calloc(1, (size_t)size) : malloc((size_t)size);
}

void *LocalFree(void *p)
{
  free(p);
  return NULL;
}

/* ---- ShellExecuteEx ---- */

/* The VB ShellExecuteInfo: pointer fields are 8 bytes with natural alignment on this host. */
typedef struct {
  DWORD cbSize;
  DWORD fMask;
  void *hwnd;
  WCHAR *lpVerb;
  WCHAR *lpFile;
  WCHAR *lpParameters;
  WCHAR *lpDirectory;
  int32_t nShow;
  void *hInstApp;
  void *lpIDList;
  void *lpClass;
  void *hkeyClass;
  DWORD dwHotKey;
  void *hIcon;
  void *hProcess;
} SHELLEXECUTEINFO;

/* UTF-16 (NUL-terminated) to a new UTF-8 string. */
static char *to_utf8(const WCHAR *w)
{
  size_t n = 0, i = 0;
  while (w[n]) n++;
  char *s = malloc(n * 3 + 1);
  for (size_t k = 0; k < n; k++) {
    uint32_t c = w[k];
    if (c >= 0xD800 && c < 0xDC00 && k + 1 < n) c = 0x10000 + ((c - 0xD800) << 10) + (w[++k] - 0xDC00);
    if (c < 0x80) s[i++] = (char)c;
    else if (c < 0x800) { s[i++] = (char)(0xC0 | c >> 6); s[i++] = (char)(0x80 | (c & 0x3F)); }
    else if (c < 0x10000) { s[i++] = (char)(0xE0 | c >> 12); s[i++] = (char)(0x80 | (c >> 6 & 0x3F)); s[i++] = (char)(0x80 | (c & 0x3F)); }
    else { s[i++] = (char)(0xF0 | c >> 18); s[i++] = (char)(0x80 | (c >> 12 & 0x3F)); s[i++] = (char)(0x80 | (c >> 6 & 0x3F)); s[i++] = (char)(0x80 | (c & 0x3F)); }
  }
  s[i] = 0;
  return s;
}

/* Waits for the started process so it leaves no zombie. */
static void *reap(void *pid)
{
  waitpid((pid_t)(intptr_t)pid, NULL, 0);
  return NULL;
}

int ShellExecuteEx(SHELLEXECUTEINFO *info)
{
  char *file = to_utf8(info->lpFile);
  char *params = info->lpParameters ? to_utf8(info->lpParameters) : NULL;
  char *argv[64];
  int argc = 0;
  argv[argc++] = file;
  for (char *save, *t = params ? strtok_r(params, " \t", &save) : NULL; t && argc < 63;
       t = strtok_r(NULL, " \t", &save))
    argv[argc++] = t;
  argv[argc] = NULL;
  pid_t pid;
  int ok = posix_spawn(&pid, file, NULL, NULL, argv, environ) == 0;
  if (ok) {
    pthread_t t;
    pthread_create(&t, NULL, reap, (void *)(intptr_t)pid);
    pthread_detach(t);
  }
  free(file);
  free(params);
  return ok;
}

/* ---- Message queues ---- */

typedef struct {
  DWORD dwSize;
  DWORD dwFlags;
  DWORD dwMaxMessages;
  DWORD cbMaxMessage;
  int bReadAccess;
} MSGQUEUEOPTIONS;

typedef struct message {
  struct message *next;
  DWORD size;
  DWORD flags;
  unsigned char data[];
} message;

typedef struct {
  pthread_mutex_t lock;
  pthread_cond_t ready;
  message *head, *tail;
} msgqueue;

void *CreateMsgQueue(const WCHAR *name, MSGQUEUEOPTIONS *options)
{
  (void)name;
  (void)options;
  msgqueue *q = calloc(1, sizeof *q);
  pthread_mutex_init(&q->lock, NULL);
  pthread_cond_init(&q->ready, NULL);
  return q;
}

static void queue_write(msgqueue *q, const void *data, DWORD size)
{
  message *m = malloc(sizeof *m + size);
  m->next = NULL;
  m->size = size;
  m->flags = 0;
  memcpy(m->data, data, size);
  pthread_mutex_lock(&q->lock);
  if (q->tail) q->tail->next = m; else q->head = m;
  q->tail = m;
  pthread_cond_signal(&q->ready);
  pthread_mutex_unlock(&q->lock);
}

#define INFINITE 0xFFFFFFFFu

/* Takes the oldest message; FALSE when none arrives within timeout milliseconds. */
int ReadMsgQueue(msgqueue *q, void *buffer, DWORD cbBufferSize, DWORD *bytesRead, DWORD timeout,
                 DWORD *flags)
{
  struct timespec until;
  clock_gettime(CLOCK_REALTIME, &until);
  until.tv_sec += timeout / 1000;
  until.tv_nsec += (long)(timeout % 1000) * 1000000;
  if (until.tv_nsec >= 1000000000) { until.tv_sec++; until.tv_nsec -= 1000000000; }
  pthread_mutex_lock(&q->lock);
  while (!q->head) {
    int rc = timeout == INFINITE ? pthread_cond_wait(&q->ready, &q->lock)
                                 : pthread_cond_timedwait(&q->ready, &q->lock, &until);
    if (rc == ETIMEDOUT && !q->head) {
      pthread_mutex_unlock(&q->lock);
      return 0;
    }
  }
  message *m = q->head;
  q->head = m->next;
  if (!q->head) q->tail = NULL;
  pthread_mutex_unlock(&q->lock);
  DWORD n = m->size < cbBufferSize ? m->size : cbBufferSize;
  memcpy(buffer, m->data, n);
  *bytesRead = n;
  *flags = m->flags;
  free(m);
  return 1;
}

int CloseMsgQueue(msgqueue *q)
{
  for (message *m = q->head, *next; m; m = next) {
    next = m->next;
    free(m);
  }
  pthread_cond_destroy(&q->ready);
  pthread_mutex_destroy(&q->lock);
  free(q);
  return 1;
}

/* ---- Power notifications ---- */

#define PBT_TRANSITION 0x1

static const struct { const char *name; DWORD bit; } power_states[] = {
  { "on", 0x00010000 },       { "off", 0x00020000 },     { "critical", 0x00040000 },
  { "boot", 0x00080000 },     { "idle", 0x00100000 },    { "suspend", 0x00200000 },
  { "resuming", 0x00400000 }, { "reset", 0x00800000 },   { "useridle", 0 },
};

typedef struct {
  msgqueue *queue;
  int fifo;
  int stop[2];
  pthread_t thread;
} notification;

/* One POWER_BROADCAST: Message, Flags, Length (bytes of the name), then the name in UTF-16. */
static void broadcast(msgqueue *q, const char *name)
{
  size_t len = strlen(name);
  unsigned char buf[12 + 2 * 256];
  DWORD header[3] = { PBT_TRANSITION, 0, (DWORD)(2 * len) };
  if (len > 255) return;
  for (size_t i = 0; i < sizeof power_states / sizeof power_states[0]; i++)
    if (strcasecmp(name, power_states[i].name) == 0) header[1] = power_states[i].bit;
  memcpy(buf, header, sizeof header);
  for (size_t i = 0; i <= len; i++) {
    buf[12 + 2 * i] = (unsigned char)name[i];
    buf[13 + 2 * i] = 0;
  }
  queue_write(q, buf, 12 + 2 * (DWORD)len + 2);
}

/* Reads lines from the pipe until StopPowerNotifications signals the stop pipe. */
static void *power_reader(void *arg)
{
  notification *n = arg;
  char line[256];
  size_t used = 0;
  struct pollfd fds[2] = { { n->fifo, POLLIN, 0 }, { n->stop[0], POLLIN, 0 } };
  for (;;) {
    if (poll(fds, 2, -1) < 0 && errno == EINTR) continue;
    if (fds[1].revents) break;
    ssize_t got = read(n->fifo, line + used, sizeof line - 1 - used);
    if (got <= 0) continue;
    used += (size_t)got;
    char *start = line, *end;
    while ((end = memchr(start, '\n', used - (size_t)(start - line)))) {
      *end = 0;
      char *s = start;
      while (*s == ' ' || *s == '\t') s++;
      for (char *e = end; e > s && (e[-1] == '\r' || e[-1] == ' ' || e[-1] == '\t'); ) *--e = 0;
      if (*s) broadcast(n->queue, s);
      start = end + 1;
    }
    used -= (size_t)(start - line);
    memmove(line, start, used);
    if (used == sizeof line - 1) used = 0;
  }
  return NULL;
}

void *RequestPowerNotifications(msgqueue *q, DWORD flags)
{
  const char *path = getenv("COREDLL_POWER");
  if (!path || !*path) path = "/tmp/coredll-power";
  (void)flags;
  mkfifo(path, 0666);
  /* Read-write, so the open never waits for a writer and the pipe never reports end of file. */
  int fd = open(path, O_RDWR | O_CLOEXEC);
  if (fd < 0) return NULL;
  notification *n = calloc(1, sizeof *n);
  n->queue = q;
  n->fifo = fd;
  pipe2(n->stop, O_CLOEXEC);
  pthread_create(&n->thread, NULL, power_reader, n);
  return n;
}

int StopPowerNotifications(notification *n)
{
  if (!n) return 0;
  write(n->stop[1], "", 1);
  pthread_join(n->thread, NULL);
  close(n->stop[0]);
  close(n->stop[1]);
  close(n->fifo);
  free(n);
  return 1;
}
