/*
 * Stand-in für kernel32.dll unter Linux/Mono, nur was der Velvevik-Tutor aufruft:
 *  - QueryPerformanceCounter/-Frequency: eine monotone Uhr in Nanosekunden.
 *  - GetVolumeInformationA: die Seriennummer eines Laufwerks, hier aus der festen Kennung dieses
 *    Rechners (/etc/machine-id) gebildet.
 */
#include <stdint.h>
#include <stdio.h>
#include <time.h>
#include <unistd.h>

int32_t QueryPerformanceCounter(int64_t *zaehler)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    *zaehler = (int64_t)ts.tv_sec * 1000000000 + ts.tv_nsec;
    return 1;
}

int32_t QueryPerformanceFrequency(int64_t *frequenz)
{
    *frequenz = 1000000000;
    return 1;
}

int32_t GetVolumeInformationA(const char *wurzel, char *name, int32_t name_size, uint32_t *seriennummer,
                              uint32_t *max_laenge, uint32_t *flags, char *dateisystem, int32_t dateisystem_size)
{
    char kennung[256] = "";
    FILE *f = fopen("/etc/machine-id", "r");
    uint32_t hash = 2166136261u;
    if (!f || !fgets(kennung, sizeof kennung, f)) gethostname(kennung, sizeof kennung);
    if (f) fclose(f);
    for (const char *p = kennung; *p && *p != '\n'; p++) hash = (hash ^ (unsigned char)*p) * 16777619u;
    if (seriennummer) *seriennummer = hash;
    if (max_laenge) *max_laenge = 255;
    if (flags) *flags = 0;
    if (name && name_size > 0) name[0] = 0;
    if (dateisystem && dateisystem_size > 0) dateisystem[0] = 0;
    return 1;
}
