/*
 * Stand-in for FTD2XX.DLL, the FTDI D2XX driver of the recorder's USB link (ModulFtd2XX), which
 * can't be had here. Mono loads it for "FTD2XX.DLL" through the dllmap in Impedance.exe.config.
 * It plays one recorder, description FTD2XX_DESCRIPTION, with a two-channel pH catheter on a
 * calibration bench: the electrode sits in air when the link opens and moves on to the next
 * vessel each time the program purges the receive queue (FT_Purge), in the order of the
 * calibration pictures: distilled water, pH 7.01, distilled water, pH 4.01, then round again.
 * While open it sends one record a second in the .dat layout dataDownloadForm parses (head,
 * yy MM dd HH mm ss, pH and impedance channel counts, temperature in 0.1 degC, battery in mV,
 * event code, per pH channel the electrode voltage in mV and pH*100, no impedance channels; a
 * record of 15 + 4 * 2 bytes, values high byte first).
 * Electrode voltage: channel c gives OFFSET[c] + SLOPE[c] * pH mV (in air 0 mV).
 * Functions: those ModulFtd2XX and calibrationForm call.
 */
#include <string.h>
#include <time.h>

#define FTD2XX_DESCRIPTION "pH Impedance Recorder"
#define FT_OK 0
#define FT_INVALID_HANDLE 1
#define FT_DEVICE_NOT_FOUND 2
#define FT_DEVICE_NOT_OPENED 3
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u
#define FT_OPEN_BY_SERIAL_NUMBER 1
#define FT_OPEN_BY_DESCRIPTION 2
#define FT_PURGE_RX 1
#define NPH 2
#define RECLEN (15 + 4 * NPH)
#define HANDLE 1

static const double SLOPE[NPH] = { -52.19, -49.5 };   /* mV per pH */
static const double OFFSET[NPH] = { 2365.0, 2330.0 }; /* mV at pH 0 */
static const double VESSEL_PH[4] = { 7.00, 7.01, 7.00, 4.01 };

static int opened = 0;
static int vessel = -1;        /* -1: in air */
static double since = 0;       /* time the electrode came into the vessel, s */
static long sent = 0;          /* records read since then */

static double now(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec + ts.tv_nsec / 1e9;
}

/* Records due: one at once, then one each second. */
static long due(void)
{
    return (long)(now() - since) + 1 - sent;
}

static void put(unsigned char *p, int v)
{
    p[0] = (unsigned char)(v >> 8);
    p[1] = (unsigned char)v;
}

static void record(unsigned char *d)
{
    time_t t = time(NULL);
    struct tm tm;
    localtime_r(&t, &tm);
    memset(d, 0, RECLEN);
    d[0] = 0xAA;
    d[1] = tm.tm_year % 100; d[2] = tm.tm_mon + 1; d[3] = tm.tm_mday;
    d[4] = tm.tm_hour; d[5] = tm.tm_min; d[6] = tm.tm_sec;
    d[7] = NPH;
    d[8] = 0;
    put(d + 9, 365);     /* 36.5 degC */
    put(d + 11, 4100);   /* battery */
    for (int c = 0; c < NPH; c++)
    {
        double ph = vessel < 0 ? 0 : VESSEL_PH[vessel];
        double mv = vessel < 0 ? 0 : OFFSET[c] + SLOPE[c] * ph;
        put(d + 14 + 4 * c, (int)(mv + 0.5));
        put(d + 16 + 4 * c, (int)(ph * 100 + 0.5));
    }
}

int FT_ListDevices(void *arg1, void *arg2, unsigned int flags)
{
    if (flags & FT_LIST_NUMBER_ONLY)
    {
        *(int *)arg1 = 1;
        return FT_OK;
    }
    if ((flags & FT_LIST_BY_INDEX) && (int)(long)arg1 == 0 && (flags & FT_OPEN_BY_DESCRIPTION))
    {
        strcpy((char *)arg2, FTD2XX_DESCRIPTION);
        return FT_OK;
    }
    return FT_DEVICE_NOT_FOUND;
}

int FT_OpenEx(const char *arg, int flags, int *handle)
{
    if (!(flags & FT_OPEN_BY_DESCRIPTION) || strcmp(arg, FTD2XX_DESCRIPTION) != 0)
        return FT_DEVICE_NOT_FOUND;
    opened = 1;
    vessel = -1;
    since = now();
    sent = 0;
    *handle = HANDLE;
    return FT_OK;
}

int FT_Close(int handle)
{
    if (handle != HANDLE || !opened)
        return FT_INVALID_HANDLE;
    opened = 0;
    return FT_OK;
}

int FT_SetBaudRate(int handle, int baud)
{
    return handle == HANDLE && opened ? FT_OK : FT_INVALID_HANDLE;
}

int FT_SetDataCharacteristics(int handle, unsigned char bits, unsigned char stop, unsigned char parity)
{
    return handle == HANDLE && opened ? FT_OK : FT_INVALID_HANDLE;
}

int FT_Purge(int handle, int mask)
{
    if (handle != HANDLE || !opened)
        return FT_INVALID_HANDLE;
    if (mask & FT_PURGE_RX)
    {
        vessel = (vessel + 1) % 4;
        since = now();
        sent = 0;
    }
    return FT_OK;
}

int FT_GetQueueStatus(int handle, int *rx)
{
    if (handle != HANDLE || !opened)
        return FT_DEVICE_NOT_OPENED;
    *rx = (int)(due() * RECLEN);
    return FT_OK;
}

int FT_Read(int handle, unsigned char *buf, int size, int *got)
{
    if (handle != HANDLE || !opened)
        return FT_DEVICE_NOT_OPENED;
    *got = 0;
    while (*got + RECLEN <= size && due() > 0)
    {
        record(buf + *got);
        *got += RECLEN;
        sent++;
    }
    return FT_OK;
}
