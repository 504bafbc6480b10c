/*
 * Stand-in für winmm.dll (Windows-Multimedia) unter Linux/Mono: ein MIDI-Ausgang und ein
 * MIDI-Eingang, kein echtes Gerät.
 *  - MIDI Out: midiOutShortMsg schreibt jede Nachricht als drei Hex-Bytes in eine Zeile, nach
 *    WINMM_OUT_LOG (Datei) oder sonst auf die Standardausgabe.
 *  - MIDI In: midiInStart liest die Datei aus WINMM_IN_FILE; jede Zeile mit Hex-Bytes
 *    ("90 3C 64") kommt als MIM_DATA an die Callback-Funktion, Byte 1 im niedrigsten Byte von
 *    dwParam1, auf einem eigenen Thread wie bei einer Tastatur.
 * Strukturen wie in CMidi.vb (gepackt, Int32-Handles und -Parameter).
 */
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define MMSYSERR_BADDEVICEID 2
#define MMSYSERR_INVALHANDLE 5
#define MIM_DATA 0x3C3
#define H_OUT 1
#define H_IN 2

typedef void (*MidiInProc)(int32_t hMidiIn, int32_t wMsg, int32_t dwInstance, int32_t dwParam1, int32_t dwParam2);

static int out_offen;
static FILE *out_log;
static MidiInProc in_callback;
static int32_t in_instance;
static pthread_t in_thread;
static volatile int in_laeuft;

static int32_t caps_fuellen(unsigned char *caps, int32_t size, int32_t name_pos, const char *name)
{
    memset(caps, 0, size);
    if (size > name_pos) strncpy((char *)caps + name_pos, name, (size_t)(size - name_pos < 32 ? size - name_pos : 32) - 1);
    return 0;
}

static int32_t fehlertext(int32_t err, char *text, int32_t size)
{
    if (text && size > 0) snprintf(text, size, "winmm-Stand-in: Fehler %d", err);
    return 0;
}

/* ---------------- MIDI Out ---------------- */

int32_t midiOutGetNumDevs(void) { return 1; }

int32_t midiOutGetDevCapsA(int32_t id, unsigned char *caps, int32_t size)
{
    if (id != 0) return MMSYSERR_BADDEVICEID;
    return caps_fuellen(caps, size, 8, "Stand-in MIDI Out");
}

int32_t midiOutOpen(int32_t *h, int32_t id, int32_t cb, int32_t inst, int32_t flags)
{
    if (id != 0) return MMSYSERR_BADDEVICEID;
    if (!out_log) {
        const char *pfad = getenv("WINMM_OUT_LOG");
        out_log = (pfad && *pfad) ? fopen(pfad, "a") : NULL;
        if (!out_log) out_log = stdout;
    }
    out_offen = 1;
    *h = H_OUT;
    return 0;
}

int32_t midiOutShortMsg(int32_t h, int32_t msg)
{
    if (h != H_OUT || !out_offen) return MMSYSERR_INVALHANDLE;
    fprintf(out_log, "%02X %02X %02X\n", msg & 0xFF, (msg >> 8) & 0xFF, (msg >> 16) & 0xFF);
    fflush(out_log);
    return 0;
}

int32_t midiOutPrepareHeader(int32_t h, void *hdr, int32_t size) { return h == H_OUT ? 0 : MMSYSERR_INVALHANDLE; }
int32_t midiOutUnprepareHeader(int32_t h, void *hdr, int32_t size) { return h == H_OUT ? 0 : MMSYSERR_INVALHANDLE; }

int32_t midiOutLongMsg(int32_t h, int32_t *hdr, int32_t size)
{
    if (h != H_OUT || !out_offen) return MMSYSERR_INVALHANDLE;
    fprintf(out_log, "SysEx %d Bytes\n", hdr[1]);
    fflush(out_log);
    return 0;
}

int32_t midiOutClose(int32_t h)
{
    if (h != H_OUT) return MMSYSERR_INVALHANDLE;
    out_offen = 0;
    return 0;
}

int32_t midiOutGetErrorTextA(int32_t err, char *text, int32_t size) { return fehlertext(err, text, size); }

/* ---------------- MIDI In ---------------- */

int32_t midiInGetNumDevs(void) { return 1; }

int32_t midiInGetDevCapsA(int32_t id, unsigned char *caps, int32_t size)
{
    if (id != 0) return MMSYSERR_BADDEVICEID;
    return caps_fuellen(caps, size, 8, "Stand-in MIDI In");
}

int32_t midiInOpen(int32_t *h, int32_t id, MidiInProc cb, int32_t inst, int32_t flags)
{
    if (id != 0) return MMSYSERR_BADDEVICEID;
    in_callback = cb;
    in_instance = inst;
    *h = H_IN;
    return 0;
}

static void *in_lesen(void *arg)
{
    const char *pfad = getenv("WINMM_IN_FILE");
    FILE *f = (pfad && *pfad) ? fopen(pfad, "r") : NULL;
    char zeile[256];
    if (!f) return NULL;
    while (in_laeuft && fgets(zeile, sizeof zeile, f)) {
        unsigned int b[3] = {0, 0, 0};
        int n = sscanf(zeile, "%x %x %x", &b[0], &b[1], &b[2]);
        if (n < 1) continue;
        usleep(200000);
        if (!in_laeuft) break;
        in_callback(H_IN, MIM_DATA, in_instance, (int32_t)(b[0] | b[1] << 8 | b[2] << 16), 0);
    }
    fclose(f);
    return NULL;
}

static void in_anhalten(void)
{
    if (!in_laeuft) return;
    in_laeuft = 0;
    if (!pthread_equal(pthread_self(), in_thread)) pthread_join(in_thread, NULL);
}

int32_t midiInStart(int32_t h)
{
    if (h != H_IN || !in_callback) return MMSYSERR_INVALHANDLE;
    if (in_laeuft) return 0;
    in_laeuft = 1;
    pthread_create(&in_thread, NULL, in_lesen, NULL);
    return 0;
}

int32_t midiInStop(int32_t h)
{
    if (h != H_IN) return MMSYSERR_INVALHANDLE;
    in_anhalten();
    return 0;
}

int32_t midiInReset(int32_t h) { return midiInStop(h); }

int32_t midiInClose(int32_t h)
{
    if (h != H_IN) return MMSYSERR_INVALHANDLE;
    in_anhalten();
    in_callback = NULL;
    return 0;
}

int32_t midiInPrepareHeader(int32_t h, void *hdr, int32_t size) { return h == H_IN ? 0 : MMSYSERR_INVALHANDLE; }
int32_t midiInUnprepareHeader(int32_t h, void *hdr, int32_t size) { return h == H_IN ? 0 : MMSYSERR_INVALHANDLE; }
int32_t midiInAddBuffer(int32_t h, void *hdr, int32_t size) { return h == H_IN ? 0 : MMSYSERR_INVALHANDLE; }

int32_t midiInGetErrorTextA(int32_t err, char *text, int32_t size) { return fehlertext(err, text, size); }
