/*
 * Stand-in for Windows' winmm.dll audio input, built as libwinmm.so for Mono. It answers the
 * waveIn calls that src/WaveNative.vb makes, and timeBeginPeriod / timeEndPeriod.
 * The input devices are the WAV files (44100 Hz, 16 bit, mono) listed, separated by ':', in the
 * environment variable WINMM_INPUTS; each is named "<file name> (WAV file)". Device -1
 * (WAVE_MAPPER) is the first. Once started, each queued buffer is filled with the file's samples
 * at the pace of real time and handed back (WHDR_DONE); after the file's end, silence.
 */
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define WHDR_DONE 1
#define WHDR_PREPARED 2
#define WHDR_INQUEUE 16
#define WAVE_MAPPER 0xFFFFFFFFu

typedef struct wavehdr {
    char *lpData;
    uint32_t dwBufferLength, dwBytesRecorded;
    uintptr_t dwUser;
    uint32_t dwFlags, dwLoops;
    struct wavehdr *lpNext;
    uintptr_t reserved;
} WAVEHDR;

typedef struct {
    uint16_t wMid, wPid;
    uint32_t vDriverVersion;
    uint16_t szPname[32];
    uint32_t dwFormats;
    uint16_t wChannels, wReserved1;
} WAVEINCAPSW;

typedef struct {
    FILE *file;
    WAVEHDR *queue[64];
    int queued;
    int running;
    pthread_t thread;
    pthread_mutex_t lock;
} WaveIn;

/* The n-th path of WINMM_INPUTS into path; 0 when there is none. */
static int input_path(unsigned n, char *path, size_t size) {
    const char *s = getenv("WINMM_INPUTS");
    if (!s || !*s) return 0;
    for (; n > 0; n--) {
        s = strchr(s, ':');
        if (!s) return 0;
        s++;
    }
    size_t len = strcspn(s, ":");
    if (len == 0 || len >= size) return 0;
    memcpy(path, s, len);
    path[len] = 0;
    return 1;
}

unsigned waveInGetNumDevs(void) {
    char path[4096];
    unsigned n = 0;
    while (input_path(n, path, sizeof path)) n++;
    return n;
}

unsigned waveInGetDevCapsW(uintptr_t id, WAVEINCAPSW *caps, unsigned size) {
    char path[4096], name[64];
    if (id == WAVE_MAPPER || id == (uintptr_t)-1) id = 0;
    if (!input_path((unsigned)id, path, sizeof path)) return 2; /* MMSYSERR_BADDEVICEID */
    const char *base = strrchr(path, '/');
    snprintf(name, sizeof name, "%s (WAV file)", base ? base + 1 : path);
    memset(caps, 0, size < sizeof *caps ? size : sizeof *caps);
    for (int i = 0; i < 31 && name[i]; i++) caps->szPname[i] = (unsigned char)name[i];
    caps->wChannels = 1;
    return 0;
}

static double now(void) {
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec + t.tv_nsec / 1e9;
}

/* Hands the queued buffers back in order, each when its audio has been played in real time. */
static void *play(void *arg) {
    WaveIn *w = arg;
    double start = now(), played = 0; /* seconds */
    while (w->running) {
        pthread_mutex_lock(&w->lock);
        WAVEHDR *h = w->queued ? w->queue[0] : NULL;
        pthread_mutex_unlock(&w->lock);
        double due = h ? start + played + h->dwBufferLength / 88200.0 : 0;
        if (!h || now() < due) {
            usleep(1000);
            continue;
        }
        size_t got = w->file ? fread(h->lpData, 1, h->dwBufferLength, w->file) : 0;
        memset(h->lpData + got, 0, h->dwBufferLength - got);
        played += h->dwBufferLength / 88200.0;
        pthread_mutex_lock(&w->lock);
        memmove(w->queue, w->queue + 1, --w->queued * sizeof *w->queue);
        h->dwBytesRecorded = h->dwBufferLength;
        h->dwFlags = (h->dwFlags & ~WHDR_INQUEUE) | WHDR_DONE;
        pthread_mutex_unlock(&w->lock);
    }
    return NULL;
}

unsigned waveInOpen(WaveIn **phwi, unsigned id, const void *format, uintptr_t callback, uintptr_t instance, uint32_t flags) {
    char path[4096], chunk[4];
    uint32_t size;
    if (id == WAVE_MAPPER) id = 0;
    if (!input_path(id, path, sizeof path)) return 2; /* MMSYSERR_BADDEVICEID */
    WaveIn *w = calloc(1, sizeof *w);
    pthread_mutex_init(&w->lock, NULL);
    w->file = fopen(path, "rb");
    /* skip the RIFF header and every chunk before "data" */
    if (w->file && fseek(w->file, 12, SEEK_SET) == 0)
        while (fread(chunk, 1, 4, w->file) == 4 && fread(&size, 4, 1, w->file) == 1 && memcmp(chunk, "data", 4) != 0)
            fseek(w->file, size + (size & 1), SEEK_CUR);
    *phwi = w;
    return 0;
}

unsigned waveInPrepareHeader(WaveIn *w, WAVEHDR *h, unsigned size) {
    h->dwFlags |= WHDR_PREPARED;
    return 0;
}

unsigned waveInUnprepareHeader(WaveIn *w, WAVEHDR *h, unsigned size) {
    h->dwFlags &= ~WHDR_PREPARED;
    return 0;
}

unsigned waveInAddBuffer(WaveIn *w, WAVEHDR *h, unsigned size) {
    pthread_mutex_lock(&w->lock);
    h->dwFlags = (h->dwFlags & ~WHDR_DONE) | WHDR_INQUEUE;
    h->dwBytesRecorded = 0;
    w->queue[w->queued++] = h;
    pthread_mutex_unlock(&w->lock);
    return 0;
}

unsigned waveInStart(WaveIn *w) {
    if (!w->running) {
        w->running = 1;
        pthread_create(&w->thread, NULL, play, w);
    }
    return 0;
}

/* Stops and hands back every queued buffer. */
unsigned waveInReset(WaveIn *w) {
    if (w->running) {
        w->running = 0;
        pthread_join(w->thread, NULL);
    }
    pthread_mutex_lock(&w->lock);
    for (int i = 0; i < w->queued; i++) w->queue[i]->dwFlags = (w->queue[i]->dwFlags & ~WHDR_INQUEUE) | WHDR_DONE;
    w->queued = 0;
    pthread_mutex_unlock(&w->lock);
    return 0;
}

unsigned waveInClose(WaveIn *w) {
    waveInReset(w);
    if (w->file) fclose(w->file);
    free(w);
    return 0;
}

unsigned timeBeginPeriod(unsigned period) { return 0; }
unsigned timeEndPeriod(unsigned period) { return 0; }
