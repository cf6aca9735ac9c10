/*
 * Stand-in for enttec.dll, the driver of the USB DMX/RDM adapter, together with the RDM bus
 * behind it. Built as libenttec.so by build/Fixture/Fixture.csproj (gcc); Mono finds it beside
 * the exe when the program imports "enttec.dll".
 *
 * The bus: one controller (model 15) and its fixtures (model 17, footprint 2). The controller
 * repeats RDM to its fixtures only in personality 9. While a controller in personality 11 is
 * identifying, its fixtures take start addresses one footprint apart after the controller's.
 * Fixtures take page and EEPROM writes only in their bootloader and queue the checksum of each
 * write, which a GET of QUEUED_MESSAGE returns; an empty queue answers with one 9-byte status.
 * As in the driver, discovery works on its own while GET/SET wait for RDMComms (the program's
 * comms thread) to carry them, and RDMTick (its tick thread) lets the fixtures act.
 *
 * Environment: ENTTEC_CONTROLLER (1, 0 for none), ENTTEC_FIXTURES (6), ENTTEC_MODEL (17),
 * ENTTEC_FOOTPRINT (2); ENTTEC_TRACE names a file that gets one line per flash step and
 * per address a fixture takes; ENTTEC_UNPLUGGED (0), read on every request, is a bit mask of
 * unplugged fixtures (1 << (n - 1) for fixture n, n up to 31), which then neither answer nor
 * are found.
 */
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define MAX_DEV 64
#define QUEUE 16

typedef struct {
    uint8_t uid[6];
    int controller, boot, found;
    uint16_t model, footprint, address;
    uint8_t personality, personalities, identify;
    uint8_t flash[65536], eeprom[4096];
    uint8_t queue[QUEUE][7];
    int qhead, qcount;
} device_t;

static device_t bus[MAX_DEV];
static int devices, loaded, port_open;
static int found[MAX_DEV], found_count;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static pthread_cond_t answered = PTHREAD_COND_INITIALIZER;

static struct {
    int waiting, set, pid;
    const uint8_t *uid, *data;
    uint8_t length, *out;
    uint32_t *size;
    uint16_t *type;
} request;

static int env(const char *name, int value)
{
    const char *text = getenv(name);
    return text && *text ? atoi(text) : value;
}

static void trace(const device_t *d, const char *format, int a, int b, int c)
{
    const char *path = getenv("ENTTEC_TRACE");
    FILE *f = path && *path ? fopen(path, "a") : NULL;
    if (!f) return;
    fprintf(f, "%02X%02X%02X%02X%02X%02X ", d->uid[0], d->uid[1], d->uid[2], d->uid[3], d->uid[4], d->uid[5]);
    fprintf(f, format, a, b, c);
    fputc('\n', f);
    fclose(f);
}

static void load_bus(void)
{
    int fixtures = env("ENTTEC_FIXTURES", 6), i;
    if (loaded) return;
    loaded = 1;
    if (env("ENTTEC_CONTROLLER", 1)) {
        device_t *c = &bus[devices++];
        memcpy(c->uid, "\x45\x53\x00\x00\x00\x01", 6);
        c->controller = 1;
        c->model = 15;
        c->personalities = 12;
    }
    for (i = 0; i < fixtures && devices < MAX_DEV; i++) {
        device_t *f = &bus[devices++];
        memcpy(f->uid, "\x45\x53\x00\x01\x00\x00", 6);
        f->uid[5] = (uint8_t)(i + 1);
        f->model = (uint16_t)env("ENTTEC_MODEL", 17);
        f->footprint = (uint16_t)env("ENTTEC_FOOTPRINT", 2);
        f->personalities = 4;
    }
    for (i = 0; i < devices; i++) {
        bus[i].address = 1;
        bus[i].personality = 1;
        memset(bus[i].flash, 0xFF, sizeof bus[i].flash);
        memset(bus[i].eeprom, 0xFF, sizeof bus[i].eeprom);
    }
}

/* A fixture hears RDM when it is plugged in and there is no controller or the controller
 * repeats (personality 9). */
static int reachable(const device_t *d)
{
    return d->controller || (!(env("ENTTEC_UNPLUGGED", 0) >> (d->uid[5] - 1) & 1)
                             && (!bus[0].controller || bus[0].personality == 9));
}

static device_t *find(const uint8_t *uid)
{
    int i;
    for (i = 0; uid && i < devices; i++)
        if (!memcmp(bus[i].uid, uid, 6) && reachable(&bus[i])) return &bus[i];
    return NULL;
}

uint16_t RDMInit(uint32_t value, uint32_t *msb, uint32_t *lsb, int32_t timeout)
{
    pthread_mutex_lock(&lock);
    load_bus();
    port_open = 1;
    pthread_mutex_unlock(&lock);
    return 1;
}

void ClosePort(void)
{
    pthread_mutex_lock(&lock);
    port_open = 0;
    if (request.waiting) {
        request.waiting = 0;
        pthread_cond_broadcast(&answered);
    }
    pthread_mutex_unlock(&lock);
}

/* Each pass finds one unmuted device, lowest UID first; 0 new devices ends discovery. */
uint16_t RDMDiscovery(uint8_t continous, uint8_t *ready, uint8_t *message)
{
    int i, next = -1;
    pthread_mutex_lock(&lock);
    if (!continous) {
        found_count = 0;
        for (i = 0; i < devices; i++) bus[i].found = 0;
    }
    for (i = 0; port_open && i < devices && next < 0; i++)
        if (!bus[i].found && reachable(&bus[i])) next = i;
    if (next >= 0) {
        bus[next].found = 1;
        found[found_count++] = next;
    }
    if (ready) *ready = next < 0;
    if (message)
        sprintf((char *)message, next < 0 ? "Discovery finished: %d devices" : "Found device %d", found_count);
    pthread_mutex_unlock(&lock);
    return next < 0 ? 0 : 1;
}

uint16_t GetDeviceCount(void)
{
    return (uint16_t)found_count;
}

void GetDeviceID(int position, uint8_t *id)
{
    if (id && position >= 0 && position < found_count) memcpy(id, bus[found[position]].uid, 6);
}

static void reply(const uint8_t *data, int length)
{
    if (request.size && *request.size < (uint32_t)length) length = (int)*request.size; /* the caller's capacity */
    if (request.out) memcpy(request.out, data, length);
    if (request.size) *request.size = (uint32_t)length;
    if (request.type) *request.type = 0;
}

static void nack(int reason)
{
    uint8_t data[2] = { 0, (uint8_t)reason };
    reply(data, 2);
    if (request.type) *request.type = 2;
}

static void text(const char *s)
{
    reply((const uint8_t *)s, (int)strlen(s));
}

static void get(device_t *d)
{
    uint8_t data[19] = { 0 };
    switch (request.pid) {
    case 0x0060: /* DEVICE_INFO */
        data[0] = 0x01;
        data[2] = d->model >> 8; data[3] = d->model & 0xFF;
        data[4] = d->controller ? 0x70 : 0x01; data[5] = 0x01;
        data[7] = 0x01;
        data[10] = d->footprint >> 8; data[11] = d->footprint & 0xFF;
        data[12] = d->personality; data[13] = d->personalities;
        data[14] = d->address >> 8; data[15] = d->address & 0xFF;
        reply(data, 19);
        break;
    case 0x0080: text(d->controller ? "Pixel controller" : "Pixel fixture"); break;
    case 0x0082: text(d->controller ? "Controller" : "Fixture"); break;
    case 0x1000: reply(&d->identify, 1); break;
    case 0x00E0: if (request.length) { nack(1); break; } data[0] = d->personality; data[1] = d->personalities; reply(data, 2); break;
    case 0x00F0: if (request.length) { nack(1); break; } data[0] = d->address >> 8; data[1] = d->address & 0xFF; reply(data, 2); break;
    case 0x00E1: /* DMX_PERSONALITY_DESCRIPTION: personality, footprint, no text */
        if (request.length != 1 || !request.data) { nack(1); break; }
        if (request.data[0] < 1 || request.data[0] > d->personalities) { nack(6); break; }
        data[0] = request.data[0]; data[1] = d->footprint >> 8; data[2] = d->footprint & 0xFF;
        reply(data, 3);
        break;
    case 0x0020: /* QUEUED_MESSAGE */
        if (d->qcount) {
            reply(d->queue[d->qhead], 7);
            d->qhead = (d->qhead + 1) % QUEUE;
            d->qcount--;
        } else {
            reply(data, 9); /* one status record: sub-device, type NONE, id, two data words */
        }
        break;
    default: nack(0);
    }
}

/* Page (0xF0CB) and EEPROM (0xF0CF) writes: 4 offset bytes, a length byte, the data. */
static void write_memory(device_t *d, uint8_t *memory, int size, const char *name)
{
    const uint8_t *p = request.data;
    int offset, length, sum = 0, i;
    uint8_t *echo;
    if (!d->boot) { nack(4); return; }
    if (!p || request.length < 5 || p[4] + 5 != request.length) { nack(1); return; }
    offset = p[2] * 256 + p[3];
    length = p[4];
    if (offset + length > size) { nack(6); return; }
    if (d->qcount == QUEUE) { nack(7); return; }
    for (i = 0; i < length; i++) {
        memory[offset + i] = p[5 + i];
        sum += p[5 + i];
    }
    echo = d->queue[(d->qhead + d->qcount++) % QUEUE];
    memcpy(echo, p, 5);
    echo[5] = (uint8_t)(sum >> 8);
    echo[6] = (uint8_t)sum;
    trace(d, name, offset, length, sum);
    reply(p, 0);
}

static void set(device_t *d)
{
    const uint8_t *p = request.data;
    int value;
    if (!p) { nack(1); return; }
    switch (request.pid) {
    case 0x1000: if (request.length != 1) { nack(1); return; } d->identify = p[0] != 0; reply(p, 0); break;
    case 0x00E0:
        if (request.length != 1) { nack(1); return; }
        if (p[0] < 1 || p[0] > d->personalities) { nack(6); return; }
        d->personality = p[0];
        reply(p, 0);
        break;
    case 0x00F0:
        if (request.length != 2) { nack(1); return; }
        value = p[0] * 256 + p[1];
        if (value < 1 || value > 512) { nack(6); return; }
        d->address = (uint16_t)value;
        reply(p, 0);
        break;
    case 0xF0CA: d->model = request.length > 1 ? p[0] * 256 + p[1] : p[0]; reply(p, 0); break;
    case 0xFFDF:
        d->boot = p[0] != 0;
        trace(d, d->boot ? "bootloader on" : "bootloader off", 0, 0, 0);
        reply(p, 0);
        break;
    case 0xF0CB: write_memory(d, d->flash, sizeof d->flash, "page %04X %d bytes sum %d"); break;
    case 0xF0CF: write_memory(d, d->eeprom, sizeof d->eeprom, "eeprom %04X %d bytes sum %d"); break;
    default: nack(0);
    }
}

/* The request waits for the comms thread; no answer (unknown or unreached UID) leaves the
 * caller's response type and buffers as they were. */
static void transfer(int is_set, const uint8_t *uid, int pid, uint8_t length, const uint8_t *data,
                     uint8_t *out, uint32_t *size, uint32_t timeout, uint16_t *type)
{
    struct timespec until;
    clock_gettime(CLOCK_REALTIME, &until);
    until.tv_sec += timeout / 1000;
    until.tv_nsec += (long)(timeout % 1000) * 1000000;
    if (until.tv_nsec >= 1000000000) { until.tv_sec++; until.tv_nsec -= 1000000000; }
    pthread_mutex_lock(&lock);
    if (port_open && !request.waiting) {
        request.set = is_set; request.uid = uid; request.pid = pid; request.length = length;
        request.data = data; request.out = out; request.size = size; request.type = type;
        request.waiting = 1;
        while (request.waiting)
            if (pthread_cond_timedwait(&answered, &lock, &until)) request.waiting = 0;
    }
    pthread_mutex_unlock(&lock);
}

void RDMGet(uint8_t *uid, int32_t pid, uint8_t length, uint8_t *data, uint8_t *out, uint32_t *size,
            uint32_t timeout, uint16_t sub_device, uint16_t *type)
{
    transfer(0, uid, pid, length, data, out, size, timeout, type);
}

void RDMSet(uint8_t *uid, int32_t pid, uint8_t length, uint8_t *data, uint8_t *out, uint32_t *size,
            uint32_t timeout, uint16_t sub_device, uint16_t *type)
{
    transfer(1, uid, pid, length, data, out, size, timeout, type);
}

void RDMComms(void)
{
    device_t *d;
    pthread_mutex_lock(&lock);
    if (request.waiting) {
        d = find(request.uid);
        if (d) {
            if (request.set) set(d); else get(d);
            request.waiting = 0;
            pthread_cond_broadcast(&answered);
        }
    }
    pthread_mutex_unlock(&lock);
}

void RDMTick(void)
{
    int i, k = 0;
    pthread_mutex_lock(&lock);
    if (devices && bus[0].controller && bus[0].personality == 11 && bus[0].identify) {
        for (i = 1; i < devices; i++) {
            int address = bus[0].address + ++k * bus[i].footprint;
            if (bus[i].address != address && address <= 512) {
                bus[i].address = (uint16_t)address;
                trace(&bus[i], "address %d", address, 0, 0);
            }
        }
    }
    pthread_mutex_unlock(&lock);
}
