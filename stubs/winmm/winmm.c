/*
 * Stand-in for the MIDI devices: the few functions of Windows' winmm.dll that NAudio's MidiIn and
 * MidiOut call on this program's paths, built into libwinmm.so, which Mono loads for
 * DllImport("winmm.dll") through LD_LIBRARY_PATH. It is not the Windows MIDI API.
 *
 * The folder named by MIDI_STUB_DIR (default: the current folder) is the hardware.
 * MIDI_STUB_INPUTS and MIDI_STUB_OUTPUTS give the number of ports (default 1 and 3; 0 is allowed).
 * Input port n reads the file in<n>: each line of hex bytes appended after the port was opened
 * ("B0 07 64") reaches NAudio's callback as MIM_DATA, packed status | data1 << 8 | data2 << 16.
 * Output port n appends each short message it is sent to the file out<n> as a line "B0 07 64".
 */
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define MMSYSERR_NOERROR 0
#define MMSYSERR_BADDEVICEID 2
#define MMSYSERR_INVALHANDLE 5
#define MMSYSERR_NOMEM 7
#define MIM_DATA 0x3C3

typedef void (*midi_callback)(void *handle, uint32_t msg, uintptr_t instance, uintptr_t param1, uintptr_t param2);

struct midi_in_caps { uint16_t mid, pid; uint32_t version; char name[32]; uint32_t support; };
struct midi_out_caps {
    uint16_t mid, pid; uint32_t version; char name[32];
    uint16_t technology, voices, notes, channel_mask; uint32_t support;
};

struct midi_in {
    FILE *file;
    long offset;
    midi_callback callback;
    uintptr_t instance;
    pthread_mutex_t lock;
    int started, closed;
    struct timespec start_time;
};

static int port_count(const char *name, int fallback)
{
    const char *value = getenv(name);
    return value && *value ? atoi(value) : fallback;
}

static void port_path(char *path, size_t size, const char *kind, uintptr_t id)
{
    const char *dir = getenv("MIDI_STUB_DIR");
    snprintf(path, size, "%s/%s%u", dir && *dir ? dir : ".", kind, (unsigned)id + 1);
}

unsigned int midiInGetNumDevs(void) { return port_count("MIDI_STUB_INPUTS", 1); }
unsigned int midiOutGetNumDevs(void) { return port_count("MIDI_STUB_OUTPUTS", 3); }

unsigned int midiInGetDevCaps(uintptr_t id, struct midi_in_caps *caps, unsigned int size)
{
    if (id >= midiInGetNumDevs()) return MMSYSERR_BADDEVICEID;
    memset(caps, 0, size);
    snprintf(caps->name, sizeof caps->name, "Stub MIDI In %u", (unsigned)id + 1);
    return MMSYSERR_NOERROR;
}

unsigned int midiOutGetDevCaps(uintptr_t id, struct midi_out_caps *caps, unsigned int size)
{
    if (id >= midiOutGetNumDevs()) return MMSYSERR_BADDEVICEID;
    memset(caps, 0, size);
    snprintf(caps->name, sizeof caps->name, "Stub MIDI Out %u", (unsigned)id + 1);
    caps->technology = 1; /* MOD_MIDIPORT */
    caps->channel_mask = 0xFFFF;
    return MMSYSERR_NOERROR;
}

unsigned int midiInOpen(struct midi_in **handle, uintptr_t id, midi_callback callback, uintptr_t instance, uint32_t flags)
{
    char path[4096];
    struct midi_in *port;
    (void)flags;
    if (id >= midiInGetNumDevs()) return MMSYSERR_BADDEVICEID;
    if (!(port = calloc(1, sizeof *port))) return MMSYSERR_NOMEM;
    port_path(path, sizeof path, "in", id);
    if (!(port->file = fopen(path, "a+"))) { free(port); return MMSYSERR_NOMEM; }
    fseek(port->file, 0, SEEK_END);
    port->offset = ftell(port->file);
    port->callback = callback;
    port->instance = instance;
    pthread_mutex_init(&port->lock, NULL);
    *handle = port;
    return MMSYSERR_NOERROR;
}

static void free_port(struct midi_in *port)
{
    fclose(port->file);
    pthread_mutex_destroy(&port->lock);
    free(port);
}

/* Packs the first three hex bytes of a line as a real device packs a short message. */
static int parse_line(const char *line, uint32_t *message)
{
    unsigned int value;
    int count = 0, used;
    *message = 0;
    while (count < 3 && sscanf(line, " %2x%n", &value, &used) == 1) {
        *message |= value << (8 * count++);
        line += used;
    }
    return count > 0;
}

/* Polls the port's file; once closed, it frees the port itself, so a close never waits on a
 * callback that is still running. */
static void *read_port(void *arg)
{
    struct midi_in *port = arg;
    char buffer[4096];
    for (;;) {
        fseek(port->file, port->offset, SEEK_SET);
        buffer[fread(buffer, 1, sizeof buffer - 1, port->file)] = '\0';
        char *line = buffer, *end;
        while ((end = strchr(line, '\n'))) {
            uint32_t message;
            struct timespec now;
            *end = '\0';
            port->offset += end - line + 1;
            pthread_mutex_lock(&port->lock);
            int deliver = !port->closed;
            pthread_mutex_unlock(&port->lock);
            if (deliver && parse_line(line, &message)) {
                clock_gettime(CLOCK_MONOTONIC, &now);
                long ms = (now.tv_sec - port->start_time.tv_sec) * 1000 + (now.tv_nsec - port->start_time.tv_nsec) / 1000000;
                port->callback(port, MIM_DATA, port->instance, message, (uintptr_t)ms);
            }
            line = end + 1;
        }
        pthread_mutex_lock(&port->lock);
        int closed = port->closed;
        pthread_mutex_unlock(&port->lock);
        if (closed) break;
        usleep(5000);
    }
    free_port(port);
    return NULL;
}

unsigned int midiInStart(struct midi_in *port)
{
    pthread_t thread;
    pthread_mutex_lock(&port->lock);
    int first = !port->started;
    port->started = 1;
    clock_gettime(CLOCK_MONOTONIC, &port->start_time);
    pthread_mutex_unlock(&port->lock);
    if (first) {
        pthread_create(&thread, NULL, read_port, port);
        pthread_detach(thread);
    }
    return MMSYSERR_NOERROR;
}

/* NAudio's finalizers close the handle of a port whose open failed: a null handle, refused. */
unsigned int midiInClose(struct midi_in *port)
{
    if (!port) return MMSYSERR_INVALHANDLE;
    pthread_mutex_lock(&port->lock);
    int started = port->started;
    port->closed = 1;
    pthread_mutex_unlock(&port->lock);
    if (!started) free_port(port);
    return MMSYSERR_NOERROR;
}

unsigned int midiOutOpen(FILE **handle, uintptr_t id, void *callback, uintptr_t instance, uint32_t flags)
{
    char path[4096];
    (void)callback; (void)instance; (void)flags;
    if (id >= midiOutGetNumDevs()) return MMSYSERR_BADDEVICEID;
    port_path(path, sizeof path, "out", id);
    if (!(*handle = fopen(path, "a"))) return MMSYSERR_NOMEM;
    return MMSYSERR_NOERROR;
}

unsigned int midiOutShortMsg(FILE *port, uint32_t message)
{
    fprintf(port, "%02X %02X %02X\n", message & 0xFF, (message >> 8) & 0xFF, (message >> 16) & 0xFF);
    fflush(port);
    return MMSYSERR_NOERROR;
}

unsigned int midiOutClose(FILE *port)
{
    if (!port) return MMSYSERR_INVALHANDLE;
    fclose(port);
    return MMSYSERR_NOERROR;
}
