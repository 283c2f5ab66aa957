/*
 * Stand-in for Kvaser's canlib32.dll (CANlib), with the calls KvaserCANLib makes: a loopback
 * adapter, one card (serial 10023) with three channels on one virtual bus. A frame written on a
 * handle comes back on that handle flagged TXACK (when transmit acknowledge is on) and is
 * received by every other handle that is on bus, through its acceptance filter. Each handle's
 * receive event is an eventfd, the handle form the kernel32 stand-in's WaitForSingleObject waits on.
 */
#include <pthread.h>
#include <stdint.h>
#include <string.h>
#include <sys/eventfd.h>
#include <time.h>
#include <unistd.h>

#define canOK 0
#define canERR_PARAM (-1)
#define canERR_NOMSG (-2)
#define canERR_NOTFOUND (-3)
#define canERR_NOCHANNELS (-5)
#define canERR_NOTINITIALIZED (-8)
#define canERR_NOHANDLES (-9)
#define canERR_INVHANDLE (-10)

#define canOPEN_EXCLUSIVE 0x0008
#define canMSG_RTR 0x0001
#define canMSG_EXT 0x0004
#define canMSG_TXACK 0x0040
#define canSTAT_ERROR_PASSIVE 0x1
#define canSTAT_BUS_OFF 0x2
#define canSTAT_ERROR_ACTIVE 0x8

#define CHANNELS 3
#define HANDLES 16
#define QUEUE 4096

typedef struct {
    int id;
    unsigned int dlc, flags;
    uint64_t us;
    unsigned char data[8];
} frame_t;

typedef struct {
    int used, channel, exclusive, onbus, silent, txack, evfd;
    unsigned int scale;                 /* microseconds per timer tick */
    int bitrate;
    unsigned int code_std, mask_std, code_ext, mask_ext;
    uint64_t epoch_us;
    frame_t q[QUEUE];
    int head, count;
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

void canInitializeLibrary(void)
{
    initialized = 1;
}

int canUnloadLibrary(void)
{
    pthread_mutex_lock(&lock);
    for (int h = 0; h < HANDLES; h++)
        if (handles[h].used) {
            close(handles[h].evfd);
            handles[h].used = 0;
        }
    initialized = 0;
    pthread_mutex_unlock(&lock);
    return canOK;
}

int canGetNumberOfChannels(int *count)
{
    if (!initialized)
        return canERR_NOTINITIALIZED;
    *count = CHANNELS;
    return canOK;
}

int canGetChannelData(int channel, int item, void *buf, unsigned int size)
{
    if (channel < 0 || channel >= CHANNELS)
        return canERR_NOTFOUND;
    switch (item) {
    case 6:     /* channel number on the card */
        if (size < 4) return canERR_PARAM;
        *(uint32_t *)buf = (uint32_t)channel;
        return canOK;
    case 7:     /* card serial number */
    case 11:    /* card EAN */
        if (size < 8) return canERR_PARAM;
        *(uint64_t *)buf = item == 7 ? 10023u : 7330130990000ull;
        return canOK;
    case 26: {  /* device description, ANSI */
        const char *text = "Loopback CAN stand-in";
        if (size < 1) return canERR_PARAM;
        strncpy(buf, text, size - 1);
        ((char *)buf)[size - 1] = 0;
        return canOK;
    }
    }
    return canERR_PARAM;
}

int canOpenChannel(int channel, int flags)
{
    if (!initialized)
        return canERR_NOTINITIALIZED;
    if (channel < 0 || channel >= CHANNELS)
        return canERR_NOTFOUND;
    pthread_mutex_lock(&lock);
    int free_h = -1;
    for (int h = 0; h < HANDLES; h++) {
        if (!handles[h].used) {
            if (free_h < 0) free_h = h;
        } else if (handles[h].channel == channel && (handles[h].exclusive || (flags & canOPEN_EXCLUSIVE))) {
            pthread_mutex_unlock(&lock);
            return canERR_NOCHANNELS;
        }
    }
    if (free_h < 0) {
        pthread_mutex_unlock(&lock);
        return canERR_NOHANDLES;
    }
    handle_t *p = &handles[free_h];
    memset(p, 0, sizeof *p);
    p->used = 1;
    p->channel = channel;
    p->exclusive = (flags & canOPEN_EXCLUSIVE) != 0;
    p->scale = 1000;
    p->bitrate = 125000;
    p->evfd = eventfd(0, EFD_NONBLOCK | EFD_CLOEXEC);
    p->epoch_us = now_us();
    pthread_mutex_unlock(&lock);
    return free_h;
}

int canClose(int h)
{
    pthread_mutex_lock(&lock);
    handle_t *p = get(h);
    if (p) {
        close(p->evfd);
        p->used = 0;
    }
    pthread_mutex_unlock(&lock);
    return p ? canOK : canERR_INVHANDLE;
}

int canSetBusOutputControl(int h, unsigned int driverType)
{
    handle_t *p = get(h);
    if (!p) return canERR_INVHANDLE;
    if (driverType != 1 && driverType != 4) return canERR_PARAM;   /* silent or normal */
    p->silent = driverType == 1;
    return canOK;
}

int canSetBusParams(int h, int freq, unsigned int tseg1, unsigned int tseg2, unsigned int sjw,
                    unsigned int noSamp, unsigned int syncmode)
{
    static const int predefined[] = { 1000000, 500000, 250000, 125000, 100000, 62500, 50000, 83333 };
    handle_t *p = get(h);
    (void)sjw; (void)noSamp; (void)syncmode;
    if (!p) return canERR_INVHANDLE;
    if (freq < 0 && freq >= -8)
        freq = predefined[-freq - 1];
    if (freq <= 0 || freq > 1000000)
        return canERR_PARAM;
    if (tseg1 && tseg2 && (1 + tseg1 + tseg2 < 4 || 1 + tseg1 + tseg2 > 25))
        return canERR_PARAM;
    p->bitrate = freq;
    return canOK;
}

int canAccept(int h, int envelope, unsigned int flag)
{
    handle_t *p = get(h);
    if (!p) return canERR_INVHANDLE;
    switch (flag) {
    case 3: p->code_std = (unsigned int)envelope; break;
    case 4: p->mask_std = (unsigned int)envelope; break;
    case 5: p->code_ext = (unsigned int)envelope; break;
    case 6: p->mask_ext = (unsigned int)envelope; break;
    default: return canERR_PARAM;
    }
    return canOK;
}

int canIoCtl(int h, unsigned int func, void *buf, unsigned int len)
{
    handle_t *p = get(h);
    if (!p) return canERR_INVHANDLE;
    switch (func) {
    case 6:     /* timer scale in microseconds */
        if (len < 4 || *(uint32_t *)buf == 0) return canERR_PARAM;
        p->scale = *(uint32_t *)buf;
        return canOK;
    case 7:     /* transmit acknowledge */
        p->txack = *(uint32_t *)buf != 0;
        return canOK;
    case 10:    /* flush receive buffer */
        p->count = 0;
        return canOK;
    case 13:    /* transmit request echo: not given by this adapter */
        return canOK;
    case 14:    /* receive event handle */
        if (len < 4) return canERR_PARAM;
        *(uint32_t *)buf = (uint32_t)p->evfd;
        return canOK;
    }
    return canERR_PARAM;
}

int canFlushReceiveQueue(int h)
{
    unsigned int dummy = 0;
    return canIoCtl(h, 10, &dummy, sizeof dummy);
}

int canBusOn(int h)
{
    handle_t *p = get(h);
    if (!p) return canERR_INVHANDLE;
    p->onbus = 1;
    return canOK;
}

int canBusOff(int h)
{
    handle_t *p = get(h);
    if (!p) return canERR_INVHANDLE;
    p->onbus = 0;
    return canOK;
}

int canReadStatus(int h, unsigned int *flags)
{
    handle_t *p = get(h);
    if (!p) return canERR_INVHANDLE;
    *flags = p->onbus ? canSTAT_ERROR_ACTIVE : canSTAT_BUS_OFF;
    return canOK;
}

static void deliver(handle_t *p, int id, const unsigned char *data, unsigned int dlc, unsigned int flags,
                    uint64_t us)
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
    uint64_t one = 1;
    if (write(p->evfd, &one, sizeof one) < 0) { /* counter full: a wake-up is pending anyway */ }
}

int canWrite(int h, int id, const unsigned char *msg, unsigned int dlc, unsigned int flags)
{
    pthread_mutex_lock(&lock);
    handle_t *p = get(h);
    int status = canOK;
    if (!p)
        status = canERR_INVHANDLE;
    else if (!p->onbus || p->silent)
        status = canERR_PARAM;
    else if (dlc > 15 || (flags & canMSG_EXT ? id < 0 || id > 0x1FFFFFFF : id < 0 || id > 0x7FF))
        status = canERR_PARAM;
    if (status == canOK) {
        unsigned int kept = flags & (canMSG_RTR | canMSG_EXT);
        uint64_t t = now_us();
        if (p->txack)
            deliver(p, id, msg, dlc, kept | canMSG_TXACK, t);
        for (int o = 0; o < HANDLES; o++) {
            handle_t *r = &handles[o];
            if (!r->used || r == p || !r->onbus)
                continue;
            int ext = (kept & canMSG_EXT) != 0;
            unsigned int code = ext ? r->code_ext : r->code_std, mask = ext ? r->mask_ext : r->mask_std;
            if (((unsigned int)id & mask) == (code & mask))
                deliver(r, id, kept & canMSG_RTR ? 0 : msg, dlc, kept, t);
        }
    }
    pthread_mutex_unlock(&lock);
    return status;
}

int canRead(int h, int *id, unsigned char *msg, unsigned int *dlc, unsigned int *flags, unsigned int *time)
{
    pthread_mutex_lock(&lock);
    handle_t *p = get(h);
    int status = canOK;
    if (!p)
        status = canERR_INVHANDLE;
    else if (p->count == 0)
        status = canERR_NOMSG;
    else {
        frame_t *f = &p->q[p->head];
        p->head = (p->head + 1) % QUEUE;
        p->count--;
        *id = f->id;
        memcpy(msg, f->data, 8);
        *dlc = f->dlc;
        *flags = f->flags;
        *time = (unsigned int)((f->us - p->epoch_us) / p->scale);
    }
    pthread_mutex_unlock(&lock);
    return status;
}
