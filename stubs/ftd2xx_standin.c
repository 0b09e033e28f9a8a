/*
 * Tester stand-in. This is not FTDI's D2XX driver and not a Suitcheck tester: it takes the place
 * of both (FTD2XX.dll on Windows, libftd2xx.so on Linux, and the USB tester behind it) so that the
 * program runs without the device. It exports only the FT_* functions that FTDI232Driver calls and
 * plays one simulated tester from Driver.vb's side of the protocol: a command is one byte plus its
 * payload, and each reply starts with the command byte echoed. 16-bit values go high byte first,
 * pressures are scaled by 10^decimal places.
 *
 * Environment (read when the device list is taken and when the tester is opened):
 *   STANDIN_TESTERS       testers attached, 0 = none (default 1)
 *   STANDIN_CHANNELS      channels of the tester, 1 or 2 (default 1)
 *   STANDIN_SAMPLE_MS     one tester second, and one test sample, in ms (default 1000)
 *   STANDIN_LEAK          pressure lost per sample during the test, in Pa (default 0.5)
 *   STANDIN_SILENT_AFTER  the tester stops sending after this many test samples (default never)
 *   STANDIN_BUTTON_AFTER  seconds after opening at which the tester's own start button is
 *                         pressed on channel A (default never)
 */
#include <math.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

typedef uint32_t DWORD;
typedef uint32_t FT_STATUS;

#define FT_OK 0
#define FT_INVALID_HANDLE 1
#define FT_DEVICE_NOT_FOUND 2

#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_LIST_BY_INDEX 0x40000000u
#define FT_OPEN_BY_SERIAL_NUMBER 1u
#define FT_PURGE_RX 1u

#define DESCRIPTION "Suitcheck Tester"
#define SERIAL_PREFIX "SC0000"
#define QUEUE_SIZE 4096
/* A byte the tester sends once a sample while a test runs; no command has this code. */
#define SAMPLE_BYTE 0xAA

/* The COMMANDS of Driver.vb and the payload length each one carries. */
enum { HW_VER, SW_VER, NUM_CHANNELS, GET_MODE, GET_PRESSURE, GET_RESULT, GET_CAL_DATE,
       GET_SERIAL_NUM, MAX_PRESSURE, MIN_PRESSURE, LIM_PRESSURE, STD_STRING, UNITS_STRING,
       CALIBRATE, SET_CAL_DATE, SET_SERIAL_NUM, ABORT, SET_STANDARD, SET_UNITS, DECIMAL_PLACES,
       START_TEST, MAX_SAMPLES, GET_MAX_STAB_SECS, GET_STAB_SECS, SET_CUSTOM_PARAMS,
       GET_CUSTOM_PARAMS, NUM_COMMANDS };
static const int payload[NUM_COMMANDS] = { 0, 0, 0, 1, 1, 1, 0, 0, 0, 0, 0, 0, 0,
                                            0, 7, 2, 1, 1, 1, 0, 1, 0, 0, 1, 46, 0 };

/* The TEST_MODES of Driver.vb. */
enum { IDLE, INFLATE_FAST, INFLATE_SLOW, STABILISING, PREP_TEST, TESTING, COMPLETE, BEGIN_TEST,
       CALIBRATING };

/* Stage lengths in tester seconds, in the order the stages run; TESTING lasts MAX_SAMPLE_COUNT. */
static const int stage_order[] = { BEGIN_TEST, INFLATE_FAST, INFLATE_SLOW, STABILISING, PREP_TEST };
static const int stage_seconds[] = { 2, 5, 3, 10, 3 };
#define MAX_SAMPLE_COUNT 360
#define MAX_STAB_SECONDS 600
#define CALIBRATE_SECONDS 5

static const char *standards[] = { "ISO17491-M1", "ISO17491-M2", "HEADS", "Custom" };
static const struct { const char *name; double pascals; int decimals; } units[] = {
    { "Pa", 1.0, 0 }, { "mbar", 100.0, 2 }, { "mmH2O", 9.80665, 1 }, { "inH2O", 249.089, 2 } };
/* Pressures in Pa: graph top, graph bottom, pass/fail limit, and the levels of a test. */
#define MAX_PA 1800.0
#define MIN_PA 1200.0
#define LIMIT_PA 1350.0
#define INFLATION_PA 1750.0
#define TEST_PA 1650.0

struct channel {
    int mode;
    double started;   /* ms at the test or calibration start */
    int sent;         /* samples sent since then */
    int samples;      /* test samples taken */
    double pressure;  /* Pa */
    int passed;
};

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static struct {
    /* Kept while the program runs; the set commands change them. */
    int serial, standard, unit;
    char cal_date[7];
    unsigned char custom[46];
    /* Set again at each open; each open hands out a new handle, as the real driver does. */
    DWORD handle;
    int open, channels, silent, button_pressed;
    double opened, sample_ms, leak, silent_after, button_after;
    struct channel ch[2];
    unsigned char queue[QUEUE_SIZE];
    int queued;
    unsigned char frame[64];
    int framed;
} t = { 1001, 0, 0, { '0', '1', 'J', 'a', 'n', '2', '6' } };

static double now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000.0 + ts.tv_nsec / 1e6;
}

static double env(const char *name, double fallback)
{
    const char *value = getenv(name);
    return (value && *value) ? atof(value) : fallback;
}

static void send_bytes(const unsigned char *bytes, int count)
{
    if (t.silent)
        return;
    for (int i = 0; i < count && t.queued < QUEUE_SIZE; i++)
        t.queue[t.queued++] = bytes[i];
}

static void send_value(int command, int value)
{
    unsigned char reply[3] = { (unsigned char)command, (unsigned char)(value >> 8), (unsigned char)value };
    send_bytes(reply, 3);
}

static void send_answer(int command, int answer)
{
    unsigned char reply[2] = { (unsigned char)command, (unsigned char)answer };
    send_bytes(reply, 2);
}

/* A pressure in the tester's units, scaled by its decimal places. */
static int scaled(double pa)
{
    return (int)lround(pa / units[t.unit].pascals * pow(10, units[t.unit].decimals));
}

static void start(struct channel *c, int mode)
{
    c->mode = mode;
    c->started = now_ms();
    c->sent = c->samples = c->passed = 0;
    c->pressure = 0;
}

/* Moves a channel through its stages up to the present and sends its samples. */
static void advance(struct channel *c)
{
    if (c->mode == IDLE || (c->mode == COMPLETE && c->sent == 0))
        return;
    double seconds = (now_ms() - c->started) / t.sample_ms;
    if (c->mode == CALIBRATING) {
        if (seconds >= CALIBRATE_SECONDS)
            c->mode = COMPLETE;
        return;
    }
    double stage_start = 0;
    int stage;
    for (stage = 0; stage < 5 && seconds >= stage_start + stage_seconds[stage]; stage++)
        stage_start += stage_seconds[stage];
    double into = seconds - stage_start;
    if (stage < 5) {
        c->mode = stage_order[stage];
        double f = into / stage_seconds[stage];
        if (c->mode == INFLATE_FAST)
            c->pressure = f * (INFLATION_PA - 50);
        else if (c->mode == INFLATE_SLOW)
            c->pressure = INFLATION_PA - 50 * (1 - f);
        else if (c->mode == STABILISING)
            c->pressure = INFLATION_PA - (INFLATION_PA - TEST_PA) * f;
        else if (c->mode == PREP_TEST)
            c->pressure = TEST_PA;
    } else {
        c->samples = into >= MAX_SAMPLE_COUNT ? MAX_SAMPLE_COUNT : (int)into;
        c->pressure = TEST_PA - t.leak * c->samples;
        if (c->samples < MAX_SAMPLE_COUNT) {
            c->mode = TESTING;
        } else if (c->mode != COMPLETE) {
            c->mode = COMPLETE;
            c->passed = c->pressure >= LIMIT_PA;
        }
        if (t.silent_after >= 0 && c->samples >= t.silent_after)
            t.silent = 1, t.queued = 0;
    }
    /* Samples go on after the test completes, until the channel is aborted or started again, so a
       sample lost to a purge cannot hide the end. */
    while (c->sent < (int)seconds) {
        unsigned char sample = SAMPLE_BYTE;
        send_bytes(&sample, 1);
        c->sent++;
    }
}

static void advance_all(void)
{
    if (!t.open)
        return;
    if (!t.button_pressed && t.button_after >= 0 && now_ms() - t.opened >= t.button_after * 1000) {
        t.button_pressed = 1;
        if (t.ch[0].mode == IDLE || t.ch[0].mode == COMPLETE)
            start(&t.ch[0], BEGIN_TEST);
    }
    for (int i = 0; i < t.channels; i++)
        advance(&t.ch[i]);
}

static void reply_string(int command, const char *text, int length_counts_itself)
{
    unsigned char reply[16];
    int length = (int)strlen(text);
    reply[0] = (unsigned char)command;
    reply[1] = (unsigned char)(length + length_counts_itself);
    memcpy(reply + 2, text, length);
    send_bytes(reply, length + 2);
}

static void command(const unsigned char *f)
{
    int cmd = f[0], arg = f[1];
    struct channel *c = arg < t.channels ? &t.ch[arg] : NULL;
    unsigned char reply[47];
    switch (cmd) {
    case HW_VER: send_value(cmd, 0x0102); break;
    case SW_VER: send_value(cmd, 0x0203); break;
    case NUM_CHANNELS: send_answer(cmd, t.channels); break;
    case GET_MODE: send_answer(cmd, c ? c->mode : IDLE); break;
    case GET_PRESSURE: send_value(cmd, c ? scaled(c->pressure) : 0); break;
    case GET_RESULT: send_answer(cmd, c ? c->passed : 0); break;
    case GET_CAL_DATE:
        reply[0] = (unsigned char)cmd;
        memcpy(reply + 1, t.cal_date, 7);
        send_bytes(reply, 8);
        break;
    case GET_SERIAL_NUM: send_value(cmd, t.serial); break;
    case MAX_PRESSURE: send_value(cmd, scaled(MAX_PA)); break;
    case MIN_PRESSURE: send_value(cmd, scaled(MIN_PA)); break;
    case LIM_PRESSURE: send_value(cmd, scaled(LIMIT_PA)); break;
    case STD_STRING: reply_string(cmd, standards[t.standard], 0); break;
    case UNITS_STRING: reply_string(cmd, units[t.unit].name, 1); break;
    case DECIMAL_PLACES: send_answer(cmd, units[t.unit].decimals); break;
    case MAX_SAMPLES: send_value(cmd, MAX_SAMPLE_COUNT); break;
    case GET_MAX_STAB_SECS: send_value(cmd, MAX_STAB_SECONDS); break;
    case GET_STAB_SECS: {
        int seconds = 0;
        if (c && c->mode == STABILISING)
            seconds = (int)((now_ms() - c->started) / t.sample_ms) - 2 - 5 - 3;
        send_value(cmd, seconds);
        break;
    }
    case CALIBRATE:
        start(&t.ch[0], CALIBRATING);
        send_answer(cmd, 1);
        break;
    case SET_CAL_DATE:
        memcpy(t.cal_date, f + 1, 7);
        send_answer(cmd, 1);
        break;
    case SET_SERIAL_NUM: {
        int serial = (f[1] << 8) | f[2];
        if (serial > 0)
            t.serial = serial;
        send_answer(cmd, serial > 0);
        break;
    }
    case ABORT:
        /* Acknowledged for both channel numbers, as Open aborts both on any tester. */
        if (c)
            c->mode = IDLE;
        send_answer(cmd, arg < 2);
        break;
    case SET_STANDARD:
        if (arg < 4)
            t.standard = arg;
        send_answer(cmd, arg < 4);
        break;
    case SET_UNITS:
        if (arg < 4)
            t.unit = arg;
        send_answer(cmd, arg < 4);
        break;
    case START_TEST:
        if (c)
            start(c, BEGIN_TEST);
        send_answer(cmd, c != NULL);
        break;
    case SET_CUSTOM_PARAMS:
        memcpy(t.custom, f + 1, 46);
        send_answer(cmd, 1);
        break;
    case GET_CUSTOM_PARAMS:
        reply[0] = (unsigned char)cmd;
        memcpy(reply + 1, t.custom, 46);
        send_bytes(reply, 47);
        break;
    }
}

static int testers(void)
{
    return (int)env("STANDIN_TESTERS", 1);
}

static FT_STATUS checked(DWORD handle)
{
    return (t.open && handle == t.handle) ? FT_OK : FT_INVALID_HANDLE;
}

FT_STATUS FT_ListDevices(void *arg1, void *arg2, DWORD flags)
{
    if (flags & FT_LIST_NUMBER_ONLY) {
        *(DWORD *)arg1 = (DWORD)testers();
        return FT_OK;
    }
    DWORD index = (DWORD)(uintptr_t)arg1;
    if (!(flags & FT_LIST_BY_INDEX) || (int)index >= testers())
        return FT_DEVICE_NOT_FOUND;
    if (flags & FT_OPEN_BY_SERIAL_NUMBER) {
        char *name = arg2;
        strcpy(name, SERIAL_PREFIX);
        name[strlen(SERIAL_PREFIX) - 1] = (char)('1' + index);
    } else {
        strcpy(arg2, DESCRIPTION);
    }
    return FT_OK;
}

FT_STATUS FT_OpenEx(void *arg1, DWORD flags, DWORD *handle)
{
    /* Only the first tester is played; the name arrives as a NUL-terminated string. */
    char first[16];
    strcpy(first, SERIAL_PREFIX);
    first[strlen(SERIAL_PREFIX) - 1] = '1';
    *handle = 0xFFFFFFFFu;
    if (testers() < 1 || flags != FT_OPEN_BY_SERIAL_NUMBER || strcmp(arg1, first) != 0)
        return FT_DEVICE_NOT_FOUND;
    pthread_mutex_lock(&lock);
    t.open = 1;
    t.channels = env("STANDIN_CHANNELS", 1) >= 2 ? 2 : 1;
    t.sample_ms = env("STANDIN_SAMPLE_MS", 1000);
    t.leak = env("STANDIN_LEAK", 0.5);
    t.silent_after = env("STANDIN_SILENT_AFTER", -1);
    t.button_after = env("STANDIN_BUTTON_AFTER", -1);
    t.opened = now_ms();
    t.silent = t.button_pressed = t.queued = t.framed = 0;
    t.ch[0].mode = t.ch[1].mode = IDLE;
    *handle = ++t.handle;
    pthread_mutex_unlock(&lock);
    return FT_OK;
}

FT_STATUS FT_Close(DWORD handle)
{
    pthread_mutex_lock(&lock);
    FT_STATUS status = checked(handle);
    if (status == FT_OK)
        t.open = 0;
    pthread_mutex_unlock(&lock);
    return status;
}

FT_STATUS FT_Write(DWORD handle, void *buffer, DWORD count, DWORD *written)
{
    pthread_mutex_lock(&lock);
    FT_STATUS status = checked(handle);
    *written = 0;
    if (status == FT_OK) {
        advance_all();
        const unsigned char *bytes = buffer;
        for (DWORD i = 0; i < count; i++) {
            /* A byte that starts no known command is dropped unanswered. */
            if (t.framed == 0 && bytes[i] >= NUM_COMMANDS)
                continue;
            t.frame[t.framed++] = bytes[i];
            if (t.framed == 1 + payload[t.frame[0]]) {
                t.framed = 0;
                command(t.frame);
            }
        }
        *written = count;
    }
    pthread_mutex_unlock(&lock);
    return status;
}

FT_STATUS FT_Read(DWORD handle, void *buffer, DWORD count, DWORD *read)
{
    pthread_mutex_lock(&lock);
    FT_STATUS status = checked(handle);
    *read = 0;
    if (status == FT_OK) {
        advance_all();
        int n = (int)count < t.queued ? (int)count : t.queued;
        memcpy(buffer, t.queue, n);
        memmove(t.queue, t.queue + n, t.queued - n);
        t.queued -= n;
        *read = (DWORD)n;
    }
    pthread_mutex_unlock(&lock);
    return status;
}

FT_STATUS FT_GetStatus(DWORD handle, DWORD *rx, DWORD *tx, DWORD *events)
{
    pthread_mutex_lock(&lock);
    FT_STATUS status = checked(handle);
    advance_all();
    *rx = status == FT_OK ? (DWORD)t.queued : 0;
    *tx = *events = 0;
    pthread_mutex_unlock(&lock);
    return status;
}

FT_STATUS FT_Purge(DWORD handle, DWORD mask)
{
    pthread_mutex_lock(&lock);
    FT_STATUS status = checked(handle);
    if (status == FT_OK && (mask & FT_PURGE_RX)) {
        advance_all();
        t.queued = 0;
    }
    pthread_mutex_unlock(&lock);
    return status;
}

/* Line settings: accepted on an open tester and otherwise ignored. */
FT_STATUS FT_SetBaudRate(DWORD handle, DWORD baud) { return checked(handle); }
FT_STATUS FT_SetTimeouts(DWORD handle, DWORD read_ms, DWORD write_ms) { return checked(handle); }
FT_STATUS FT_SetDataCharacteristics(DWORD handle, unsigned char bits, unsigned char stop, unsigned char parity) { return checked(handle); }
FT_STATUS FT_SetDtr(DWORD handle) { return checked(handle); }
FT_STATUS FT_ClrDtr(DWORD handle) { return checked(handle); }
FT_STATUS FT_SetRts(DWORD handle) { return checked(handle); }
FT_STATUS FT_ClrRts(DWORD handle) { return checked(handle); }
