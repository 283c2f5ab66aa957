/*
 * Stand-in for the Castor USB adapter's castorDriver.dll, with the calls CastorUSBLib makes: a
 * loopback adapter (serial 40517) with two channels on one virtual bus. A frame written on a
 * handle comes back on that handle flagged TX acknowledge (when that is on) and is received by
 * every other handle that is on bus. canReadWait blocks up to its timeout.
 */
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <time.h>

#define castorOK 0
#define castorERR_PARAM (-1)
#define castorERR_NOTFOUND (-3)
#define castorERR_TIMEOUT (-7)
#define castorERR_NOTINITIALIZED (-8)
#define castorERR_NOHANDLES (-9)
#define castorERR_INVHANDLE (-10)
#define castorERR_INVBUSSPEED (-30)

#define MSG_RTR 4
#define MSG_STD 1
#define MSG_EXT 2
#define MSG_TXACK 8

#define CHANNELS 2
#define HANDLES 8
#define QUEUE 4096

typedef struct {
    int id;
    unsigned int dlc, flags;
    uint64_t us;
    unsigned char data[8];
} frame_t;

typedef struct {
    int used, channel, onbus, silent, txack, bitrate;
    unsigned int scale;                 /* microseconds per timer tick */
    uint64_t epoch_us;
    frame_t q[QUEUE];
    int head, count;
    pthread_cond_t arrived;
} handle_t;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static handle_t handles[HANDLES];
static int initialized;

static uint64_t now_us(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (uint64_t)ts.tv_sec * 1000000u + ts.tv_nsec / 1000;
}

static handle_t *get(int h)
{
    return (h >= 0 && h < HANDLES && handles[h].used) ? &handles[h] : 0;
}

int canInitializeLib(void)
{
    initialized = 1;
    return castorOK;
}

uint64_t canGetVersion(void)
{
    return 0x00020000;
}

int canGetNumberOfChannels(int *count)
{
    if (!initialized)
        return castorERR_NOTINITIALIZED;
    *count = CHANNELS;
    return castorOK;
}

int canGetDescription(int channel, char *text)
{
    if (channel < 0 || channel >= CHANNELS)
        return castorERR_NOTFOUND;
    strcpy(text, "Castor USB loopback stand-in");
    return castorOK;
}

int canGetSerialNumber(int channel, unsigned char *buf, int length)
{
    if (channel < 0 || channel >= CHANNELS || length < 1)
        return castorERR_NOTFOUND;
    snprintf((char *)buf, (size_t)length, "%s", "40517");
    return castorOK;
}

int canOpenChannel(int channel, int *handle)
{
    if (!initialized)
        return castorERR_NOTINITIALIZED;
    if (channel < 0 || channel >= CHANNELS)
        return castorERR_NOTFOUND;
    pthread_mutex_lock(&lock);
    for (int h = 0; h < HANDLES; h++) {
        if (handles[h].used)
            continue;
        handle_t *p = &handles[h];
        memset(p, 0, sizeof *p);
        pthread_cond_init(&p->arrived, 0);
        p->used = 1;
        p->channel = channel;
        p->scale = 1;
        p->bitrate = 3;
        p->epoch_us = now_us();
        *handle = h;
        pthread_mutex_unlock(&lock);
        return castorOK;
    }
    pthread_mutex_unlock(&lock);
    return castorERR_NOHANDLES;
}

int canClose(int h)
{
    pthread_mutex_lock(&lock);
    handle_t *p = get(h);
    if (p) {
        p->used = 0;
        pthread_cond_broadcast(&p->arrived);
    }
    pthread_mutex_unlock(&lock);
    return p ? castorOK : castorERR_INVHANDLE;
}

int canSetBitRate(int h, int code)
{
    handle_t *p = get(h);
    if (!p) return castorERR_INVHANDLE;
    if (code < 1 || code > 7)       /* 1 = 1M ... 7 = 50k */
        return castorERR_INVBUSSPEED;
    p->bitrate = code;
    return castorOK;
}

int canIoCtl(int h, int func, uint32_t *buf, int buflen)
{
    handle_t *p = get(h);
    if (!p) return castorERR_INVHANDLE;
    if (buflen < 1) return castorERR_PARAM;
    switch (func) {
    case 1: p->txack = *buf != 0; return castorOK;
    case 2: p->silent = *buf != 0; return castorOK;
    case 6:
        if (*buf == 0) return castorERR_PARAM;
        p->scale = *buf;
        return castorOK;
    case 12: *buf = p->scale; return castorOK;
    }
    return castorERR_PARAM;
}

int canFlushReceiveQueue(int h)
{
    pthread_mutex_lock(&lock);
    handle_t *p = get(h);
    if (p) p->count = 0;
    pthread_mutex_unlock(&lock);
    return p ? castorOK : castorERR_INVHANDLE;
}

int canBusOn(int h)
{
    handle_t *p = get(h);
    if (!p) return castorERR_INVHANDLE;
    p->onbus = 1;
    return castorOK;
}

int canBusOff(int h)
{
    handle_t *p = get(h);
    if (!p) return castorERR_INVHANDLE;
    p->onbus = 0;
    return castorOK;
}

static void deliver(handle_t *p, int id, const unsigned char *data, unsigned int dlc, unsigned int flags, uint64_t us)
{
    if (p->count == QUEUE)
        return;     /* receive buffer overrun: the frame is lost */
    frame_t *f = &p->q[(p->head + p->count++) % QUEUE];
    f->id = id;
    f->dlc = dlc;
    f->flags = flags;
    f->us = us;
    memset(f->data, 0, 8);
    if (data)
        memcpy(f->data, data, dlc > 8 ? 8 : dlc);
    pthread_cond_signal(&p->arrived);
}

int canWrite(int h, int id, const unsigned char *msg, unsigned int dlc, unsigned int flag)
{
    pthread_mutex_lock(&lock);
    handle_t *p = get(h);
    int status = castorOK;
    if (!p)
        status = castorERR_INVHANDLE;
    else if (!p->onbus || p->silent || dlc > 8 || !(flag & (MSG_STD | MSG_EXT)))
        status = castorERR_PARAM;
    else if (flag & MSG_EXT ? id < 0 || id > 0x1FFFFFFF : id < 0 || id > 0x7FF)
        status = castorERR_PARAM;
    if (status == castorOK) {
        unsigned int kept = flag & (MSG_STD | MSG_EXT | MSG_RTR);
        const unsigned char *data = kept & MSG_RTR ? 0 : msg;
        uint64_t t = now_us();
        if (p->txack)
            deliver(p, id, data, dlc, kept | MSG_TXACK, t);
        for (int o = 0; o < HANDLES; o++)
            if (handles[o].used && &handles[o] != p && handles[o].onbus)
                deliver(&handles[o], id, data, dlc, kept, t);
    }
    pthread_mutex_unlock(&lock);
    return status;
}

int canReadWait(int h, int *id, unsigned char *msg, unsigned int *dlc, unsigned int *flag, uint64_t *time,
                unsigned int timeout)
{
    struct timespec until;
    clock_gettime(CLOCK_REALTIME, &until);
    until.tv_sec += timeout / 1000;
    until.tv_nsec += (long)(timeout % 1000) * 1000000L;
    if (until.tv_nsec >= 1000000000L) {
        until.tv_sec++;
        until.tv_nsec -= 1000000000L;
    }
    pthread_mutex_lock(&lock);
    handle_t *p = get(h);
    while (p && p->count == 0) {
        if (pthread_cond_timedwait(&p->arrived, &lock, &until) != 0)
            break;
        p = get(h);
    }
    int status;
    if (!p)
        status = castorERR_INVHANDLE;
    else if (p->count == 0)
        status = castorERR_TIMEOUT;
    else {
        frame_t *f = &p->q[p->head];
        p->head = (p->head + 1) % QUEUE;
        p->count--;
        *id = f->id;
        memcpy(msg, f->data, 8);
        *dlc = f->dlc;
        *flag = f->flags;
        *time = (f->us - p->epoch_us) / p->scale;
        status = castorOK;
    }
    pthread_mutex_unlock(&lock);
    return status;
}
