/*
 * Stand-in for Total Phase's Komodo CAN library km_api.dll, with the calls KomodoCANLib makes:
 * two loopback adapters (ports 0 and 1, unique ids 2100117 and 2100118) on one virtual bus. A
 * packet submitted on a port is read back on that port as host generated and on every other
 * enabled port as received. km_can_read waits up to the km_timeout time; timestamps count the
 * 50 MHz ticks the library converts with KM_TIMER_FREQ.
 */
#include <pthread.h>
#include <stdint.h>
#include <string.h>
#include <time.h>

#define KM_OK 0
#define KM_UNABLE_TO_OPEN (-7)
#define KM_INVALID_HANDLE (-9)
#define KM_PARAM_ERROR (-11)
#define KM_FEATURE_NOT_ACQUIRED (-13)
#define KM_NOT_ENABLED (-15)
#define KM_CAN_ASYNC_EMPTY (-104)

#define KM_READ_TIMEOUT 0x80000000u
#define FEATURES_A (0x7u << 3)
#define FEATURES_B (0x7u << 6)

#define PORTS 2
#define QUEUE 4096

typedef struct {
    uint64_t timestamp;
    uint32_t status;
    uint32_t events;
    int32_t channel;
    uint32_t bitrate_hz;
    uint8_t host_gen;
    uint8_t rx_error_count;
    uint8_t tx_error_count;
    uint32_t overflow_count;
} km_can_info_t;

typedef struct {
    uint8_t remote_req;
    uint8_t extend_addr;
    uint8_t dlc;
    uint32_t id;
} km_can_packet_t;

typedef struct {
    km_can_packet_t packet;
    uint8_t data[8];
    uint8_t host_gen;
    int32_t channel;
    uint64_t ticks;
} frame_t;

typedef struct {
    int open, enabled, pending;
    uint32_t features, timeout_ms, bitrate[2], overflow;
    int power[2];
    frame_t q[QUEUE];
    int head, count;
    pthread_cond_t arrived;
} port_t;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static port_t ports[PORTS];
static const uint32_t unique_ids[PORTS] = { 2100117, 2100118 };

static uint64_t ticks_now(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (uint64_t)ts.tv_sec * 50000000u + ts.tv_nsec / 20;
}

static port_t *get(int h)
{
    return (h >= 1 && h <= PORTS && ports[h - 1].open) ? &ports[h - 1] : 0;
}

int km_find_devices(int num_devices, uint16_t *devices)
{
    for (int i = 0; i < PORTS && i < num_devices; i++)
        devices[i] = (uint16_t)(i | (ports[i].open ? 0x8000 : 0));  /* 0x8000: port in use */
    return PORTS;
}

int km_find_devices_ext(int num_devices, uint16_t *devices, int num_ids, uint32_t *ids)
{
    for (int i = 0; i < PORTS && i < num_ids; i++)
        ids[i] = unique_ids[i];
    return km_find_devices(num_devices, devices);
}

/* A handle is the port number plus one, so it is above zero. The library opens each port once
 * and shares the handle. */
int km_open(int port)
{
    if (port < 0 || port >= PORTS)
        return KM_UNABLE_TO_OPEN;
    pthread_mutex_lock(&lock);
    port_t *p = &ports[port];
    if (!p->open) {
        memset(p, 0, sizeof *p);
        pthread_cond_init(&p->arrived, 0);
        p->open = 1;
        p->timeout_ms = 1000;
        p->bitrate[0] = p->bitrate[1] = 125000;
    }
    pthread_mutex_unlock(&lock);
    return port + 1;
}

int km_close(int h)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    p->open = 0;
    return KM_OK;
}

int km_serial_number(int h, uint64_t *serial)
{
    if (!get(h)) return KM_INVALID_HANDLE;
    *serial = unique_ids[h - 1];
    return KM_OK;
}

/* Returns the features now held, also those the port held already. */
int km_acquire(int h, uint32_t features)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    p->features |= features & (FEATURES_A | FEATURES_B);
    return (int)p->features;
}

/* Releases the given features and returns those still held. */
int km_release(int h, uint32_t features)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    p->features &= ~features;
    return (int)p->features;
}

int km_can_bitrate(int h, int ch, uint32_t bitrate)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    if ((ch != 0 && ch != 1) || bitrate > 1000000) return KM_PARAM_ERROR;
    if (bitrate)
        p->bitrate[ch] = bitrate;
    return (int)p->bitrate[ch];
}

int km_timeout(int h, uint32_t ms)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    p->timeout_ms = ms;
    return KM_OK;
}

int km_can_configure(int h, uint32_t options)
{
    (void)options;
    return get(h) ? KM_OK : KM_INVALID_HANDLE;
}

int km_latency(int h, uint32_t ms)
{
    (void)ms;
    return get(h) ? KM_OK : KM_INVALID_HANDLE;
}

int km_can_target_power(int h, int ch, int power)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    if (ch != 0 && ch != 1) return KM_PARAM_ERROR;
    if (power == 0 || power == 1)
        p->power[ch] = power;
    return power == 2 ? p->power[ch] : KM_OK;
}

int km_enable(int h)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    if (!p->features) return KM_FEATURE_NOT_ACQUIRED;
    p->enabled = 1;
    return KM_OK;
}

int km_disable(int h)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    p->enabled = 0;
    return KM_OK;
}

int km_can_query_bus_state(int h, int ch, uint8_t *brp, uint8_t *sjw, uint8_t *tseg)
{
    port_t *p = get(h);
    if (!p) return KM_INVALID_HANDLE;
    if (ch != 0 && ch != 1) return KM_PARAM_ERROR;
    if (!p->enabled) return KM_NOT_ENABLED;
    *brp = *sjw = *tseg = 0;    /* no timing errors counted on the virtual bus */
    return KM_OK;
}

static void deliver(port_t *p, const km_can_packet_t *packet, const uint8_t *data, uint8_t host_gen, int ch,
                    uint64_t ticks)
{
    if (p->count == QUEUE) {
        p->overflow++;
        return;
    }
    frame_t *f = &p->q[(p->head + p->count++) % QUEUE];
    f->packet = *packet;
    memset(f->data, 0, 8);
    if (data && !packet->remote_req)
        memcpy(f->data, data, packet->dlc > 8 ? 8 : packet->dlc);
    f->host_gen = host_gen;
    f->channel = ch;
    f->ticks = ticks;
    pthread_cond_signal(&p->arrived);
}

int km_can_async_submit(int h, int ch, int flags, const km_can_packet_t *packet, int num_bytes, const uint8_t *data)
{
    (void)flags;
    pthread_mutex_lock(&lock);
    port_t *p = get(h);
    int status = KM_OK;
    if (!p)
        status = KM_INVALID_HANDLE;
    else if (!p->enabled)
        status = KM_NOT_ENABLED;
    else if ((ch != 0 && ch != 1) || packet->dlc > 8 || num_bytes < 0 ||
             packet->id > (packet->extend_addr ? 0x1FFFFFFFu : 0x7FFu))
        status = KM_PARAM_ERROR;
    if (status == KM_OK) {
        uint64_t t = ticks_now();
        km_can_packet_t sent = *packet;
        const uint8_t *bytes = num_bytes < sent.dlc ? 0 : data;
        deliver(p, &sent, bytes, 1, ch, t);
        for (int o = 0; o < PORTS; o++)
            if (&ports[o] != p && ports[o].open && ports[o].enabled)
                deliver(&ports[o], &sent, bytes, 0, (ports[o].features & FEATURES_A) ? 0 : 1, t);
        p->pending++;
    }
    pthread_mutex_unlock(&lock);
    return status;
}

int km_can_async_collect(int h, uint32_t timeout_ms, uint32_t *arbitration_count)
{
    (void)timeout_ms;
    pthread_mutex_lock(&lock);
    port_t *p = get(h);
    int status = KM_INVALID_HANDLE;
    if (p) {
        status = p->pending ? KM_OK : KM_CAN_ASYNC_EMPTY;
        if (p->pending) {
            p->pending--;
            *arbitration_count = 1;
        }
    }
    pthread_mutex_unlock(&lock);
    return status;
}

int km_can_read(int h, km_can_info_t *info, km_can_packet_t *packet, int num_bytes, uint8_t *data)
{
    pthread_mutex_lock(&lock);
    port_t *p = get(h);
    if (!p) {
        pthread_mutex_unlock(&lock);
        return KM_INVALID_HANDLE;
    }
    if (!p->enabled) {
        pthread_mutex_unlock(&lock);
        return KM_NOT_ENABLED;
    }
    struct timespec until;
    clock_gettime(CLOCK_REALTIME, &until);
    until.tv_sec += p->timeout_ms / 1000;
    until.tv_nsec += (long)(p->timeout_ms % 1000) * 1000000L;
    if (until.tv_nsec >= 1000000000L) {
        until.tv_sec++;
        until.tv_nsec -= 1000000000L;
    }
    while (p->count == 0 && p->open && p->enabled)
        if (pthread_cond_timedwait(&p->arrived, &lock, &until) != 0)
            break;
    memset(info, 0, sizeof *info);
    info->bitrate_hz = p->bitrate[0];
    info->overflow_count = p->overflow;
    int result = 0;
    if (p->count == 0) {
        info->status = KM_READ_TIMEOUT;
        info->timestamp = ticks_now();
    } else {
        frame_t *f = &p->q[p->head];
        p->head = (p->head + 1) % QUEUE;
        p->count--;
        *packet = f->packet;
        result = f->packet.remote_req ? 0 : (f->packet.dlc < num_bytes ? f->packet.dlc : num_bytes);
        memcpy(data, f->data, (size_t)result);
        info->timestamp = f->ticks;
        info->channel = f->channel;
        info->bitrate_hz = p->bitrate[f->channel];
        info->host_gen = f->host_gen;
    }
    pthread_mutex_unlock(&lock);
    return result;
}
