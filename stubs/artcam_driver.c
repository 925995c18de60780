/* Stand-in for the thermal camera driver library (ArtCamSdk_Thermo*.dll) that CArtCam loads. No
 * camera exists here: this simulates one. The build compiles this one source under every file name
 * that CArtCam.LoadLibrary lists, with LIB_TYPE set to the type it is listed under; the frame size
 * follows the name (320 -> 320x240, 640 -> 640x480, 384 -> 384x288).
 *
 * Scene: per camera number its own background (20 C + 3 C a camera, warmer downwards) with a warm
 * spot circling over it, and +-0.1 C sensor noise. The simulated housing warms from 25 C towards
 * 40 C; a fixed-pattern offset grows with the warming since the last Nuc, which clears it.
 * Counts = (T + 40) * 50 (RANGE auto or low) or (T + 40) * 10 (RANGE high); temperature is read
 * back from the counts the same way, or through the SetTable file ("counts temperature" lines,
 * interpolated, clamped at the ends), or for types 20/21 through SetThermoTable where an entry is set.
 * Parameters with an effect: WAITTIME is the frame interval in ms, RANGE the counts scale above,
 * SHOW_MIRROR flips the colour frame and DATA_MIRROR the raw and temperature frames left-right,
 * NUC_AUTO runs a Nuc every WAITNUC ms of capture, COLOR_AUTO makes COLOR_MIN/MAX follow each
 * frame's range, AVIMAXSIZE (in MB) ends an AVI recording. The others are kept and read back.
 * Messages: WM_GRAPHPAINT (0x8002) for each frame while previewing, WM_ERROR (0x8003) with the
 * error code when a call fails, sent as X11 ClientMessages the way Mono's Windows Forms posts them.
 *
 * File layouts (rows bottom first unless named): Save IMAGE_RAW = BGR rows padded to 4 bytes, no
 * header; DATA_RAW = 16-bit counts; T_CHAR/T_BYTE/T_LONG/T_FLOAT = each pixel's temperature as
 * signed char, unsigned char, 32-bit int, float; BMP, JPEG, PNG, TIFF (colour, and 16-bit grey for
 * DATA_PNG/DATA_TIFF) through FreeImage. Rec REC_DATA appends W*H*2 bytes of counts a frame, REC_T
 * W*H*4 bytes of float temperatures a frame, REC_IMAGE an uncompressed 24-bit AVI. */
#include <X11/Xlib.h>
#include <FreeImage.h>
#include <math.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))
#if LIB_TYPE == 21 || LIB_TYPE == 30
#define W 384
#define H 288
#elif LIB_TYPE <= 12 && LIB_TYPE % 2 == 1
#define W 320
#define H 240
#else
#define W 640
#define H 480
#endif
#define N (W * H)
#define ROW3 ((W * 3 + 3) & ~3) /* a colour row padded to 4 bytes */
#define FRAME3 (ROW3 * H)
#define RING 8
#define CAMERAS 2
#define HANDLE 1

enum { E_NONE, E_NOT_INITIALIZE, E_DISABLEDDEVICE, E_CAPTURE, E_CAPTURELOST, E_PARAM, E_OUTOFMEMORY,
       E_CREATETHREAD, E_CAMERASET, E_FILENOTFOUND, E_UNSUPPORTED, E_UNKNOWN };
enum { P_NONE, P_WIDTH, P_HEIGHT, P_FPS, P_RECMODE, P_PREVIEW, P_PAUSE, P_REC, P_RINGCOUNT, P_WAITTIME,
       P_WAITNUC, P_AVIMAXSIZE, P_COLOR_AUTO, P_COLOR_MIN, P_COLOR_MAX, P_NUC_AUTO, P_RANGE,
       P_SHOW_MIRROR, P_DATA_MIRROR, P_COUNT };
enum { REC_NONE, REC_DATA, REC_IMAGE, REC_T };

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER, xlock = PTHREAD_MUTEX_INITIALIZER;
static pthread_t thread;
static int handle, last_error, running, started, camera, phase;
static int param[P_COUNT] = { [P_RINGCOUNT] = RING, [P_WAITTIME] = 33, [P_WAITNUC] = 60000,
                              [P_AVIMAXSIZE] = 100, [P_COLOR_AUTO] = 1 };
static unsigned long window;
static uint16_t ring[RING][N];
static unsigned ring_id[RING], new_id;
static float fpn[N];
static double start_time, housing_at_nuc = 25, last_nuc, fps_time;
static int fps_frames;
static uint32_t noise = 2463534242u;
static double *table_counts, *table_temp, thermo[65536], offset[65536];
static int table_len;
static unsigned char thermo_set[65536], offset_set[65536];
static unsigned char ip[4];
static FILE *rec_file;
static long avi_frames;
static Display *dpy;
static Atom post_atom;
static const unsigned char macs[CAMERAS][6] = { { 0x00, 0x26, 0xC1, 0x00, 0x00, 0x01 }, { 0x00, 0x26, 0xC1, 0x00, 0x00, 0x02 } };

static double now(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec + t.tv_nsec / 1e9;
}

static void post(int msg, long wparam, long lparam)
{
    XEvent ev;
    if (!window) return;
    pthread_mutex_lock(&xlock);
    if (!dpy && (dpy = XOpenDisplay(NULL)) != NULL) post_atom = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
    if (dpy) {
        memset(&ev, 0, sizeof ev);
        ev.xclient.type = ClientMessage;
        ev.xclient.window = window;
        ev.xclient.message_type = post_atom;
        ev.xclient.format = 32;
        ev.xclient.data.l[0] = (long)window;
        ev.xclient.data.l[1] = msg;
        ev.xclient.data.l[2] = wparam;
        ev.xclient.data.l[3] = lparam;
        XSendEvent(dpy, window, False, NoEventMask, &ev);
        XFlush(dpy);
    }
    pthread_mutex_unlock(&xlock);
}

/* Records the error, posts WM_ERROR and returns FALSE. */
static int fail(int code)
{
    last_error = code;
    post(0x8003, 0, code);
    return 0;
}

static int ok(void)
{
    last_error = E_NONE;
    return 1;
}

static double housing(void)
{
    return 40 - 15 * exp(-(now() - start_time) / 600);
}

static double scale(void)
{
    return param[P_RANGE] == 2 ? 10 : 50;
}

static double to_temperature(uint16_t counts)
{
    int i;
    if (thermo_set[counts]) return thermo[counts];
    if (table_len) {
        if (counts <= table_counts[0]) return table_temp[0];
        for (i = 1; i < table_len; i++)
            if (counts <= table_counts[i])
                return table_temp[i - 1] + (table_temp[i] - table_temp[i - 1]) * (counts - table_counts[i - 1]) / (table_counts[i] - table_counts[i - 1]);
        return table_temp[table_len - 1];
    }
    return counts / scale() - 40;
}

/* Called with the lock held: makes the next frame and returns its ID. */
static void record_frame(const uint16_t *raw);
static void stop_recording(void);
static unsigned capture(void)
{
    int x, y, i;
    double cx, cy, r, t, drift, k = scale(), a = phase * 0.05 * (camera ? -1 : 1);
    uint16_t *raw = ring[++new_id % RING], lo = 65535, hi = 0;
    if (param[P_NUC_AUTO] == 1 && (now() - last_nuc) * 1000 >= param[P_WAITNUC]) {
        housing_at_nuc = housing();
        last_nuc = now();
    }
    drift = (housing() - housing_at_nuc) * k;
    cx = W / 2 + W / 4 * cos(a);
    cy = H / 2 + H / 4 * sin(a);
    r = W / (camera ? 10.0 : 16.0);
    phase++;
    for (y = 0; y < H; y++)
        for (x = 0; x < W; x++) {
            i = y * W + x;
            noise ^= noise << 13; noise ^= noise >> 17; noise ^= noise << 5;
            t = 20 + 3 * camera + 2.0 * y / H + (15 + 5 * camera) * exp(-((x - cx) * (x - cx) + (y - cy) * (y - cy)) / (2 * r * r))
                + ((int)(noise % 201) - 100) / 1000.0;
            t = (t + 40) * k + fpn[i] * drift;
            raw[i] = t < 0 ? 0 : t > 65535 ? 65535 : (uint16_t)lround(t);
            if (raw[i] < lo) lo = raw[i];
            if (raw[i] > hi) hi = raw[i];
        }
    ring_id[new_id % RING] = new_id;
    if (param[P_COLOR_AUTO]) {
        param[P_COLOR_MIN] = lo;
        param[P_COLOR_MAX] = hi;
    }
    fps_frames++;
    if (now() - fps_time >= 1) {
        param[P_FPS] = (int)lround(fps_frames * 100 / (now() - fps_time));
        fps_time = now();
        fps_frames = 0;
    }
    if (rec_file) record_frame(raw);
    return new_id;
}

static void *capture_loop(void *arg)
{
    (void)arg;
    while (running) {
        usleep(param[P_WAITTIME] > 0 ? param[P_WAITTIME] * 1000 : 1000);
        pthread_mutex_lock(&lock);
        if (running && !param[P_PAUSE]) {
            capture();
            pthread_mutex_unlock(&lock);
            post(0x8002, 0, 0);
        } else pthread_mutex_unlock(&lock);
    }
    return NULL;
}

/* Called without the lock: ends the capture thread. */
static void stop_capture(void)
{
    pthread_mutex_lock(&lock);
    running = 0;
    pthread_mutex_unlock(&lock);
    if (started) pthread_join(thread, NULL);
    started = param[P_PREVIEW] = param[P_PAUSE] = 0;
}

/* The frame of an ID, or NULL when the ring no longer holds it. */
static const uint16_t *frame(unsigned id)
{
    return id && ring_id[id % RING] == id ? ring[id % RING] : NULL;
}

/* Pixel of row y, column x, as the data mirror shows it. */
static uint16_t data_at(const uint16_t *raw, int x, int y)
{
    return raw[y * W + (param[P_DATA_MIRROR] ? W - 1 - x : x)];
}

static void color_at(const uint16_t *raw, int x, int y, unsigned char *bgr)
{
    double range = param[P_COLOR_MAX] - param[P_COLOR_MIN];
    double v = range > 0 ? (raw[y * W + (param[P_SHOW_MIRROR] ? W - 1 - x : x)] - param[P_COLOR_MIN]) / range : 0;
    v = v < 0 ? 0 : v > 1 ? 1 : v;
    /* false colour: black, blue, magenta, red, yellow, white */
    bgr[2] = (unsigned char)(255 * (v < 0.25 ? v * 2 : v < 0.5 ? 0.5 + (v - 0.25) * 2 : 1));
    bgr[1] = (unsigned char)(255 * (v < 0.5 ? 0 : v < 0.75 ? (v - 0.5) * 4 : 1));
    bgr[0] = (unsigned char)(255 * (v < 0.25 ? v * 4 : v < 0.5 ? 1 - (v - 0.25) * 4 : v < 0.75 ? 0 : (v - 0.75) * 4));
}

static int check(int h)
{
    if (!handle || h != handle) return fail(E_NOT_INITIALIZE);
    return 1;
}

EXPORT int ArtThermo_GetDllVersion(void) { return LIB_TYPE << 16 | 1010; }
EXPORT int ArtThermo_GetLastError(int h) { (void)h; return last_error; }

EXPORT int ArtThermo_Initialize(void *hWnd)
{
    int i;
    window = (unsigned long)hWnd;
    if (!handle) {
        start_time = last_nuc = fps_time = now();
        for (i = 0; i < N; i++) fpn[i] = (float)((int)((i * 2654435761u >> 16) % 2001) - 1000) / 1000;
    }
    handle = HANDLE;
    ok();
    return handle;
}

EXPORT int ArtThermo_Release(int h)
{
    if (!check(h)) return 0;
    stop_capture();
    pthread_mutex_lock(&lock);
    stop_recording();
    pthread_mutex_unlock(&lock);
    handle = 0;
    window = 0;
    return ok();
}

EXPORT int ArtThermo_SetWindowHandle(int h, void *hWnd)
{
    if (!check(h)) return 0;
    window = (unsigned long)hWnd;
    return ok();
}

EXPORT int ArtThermo_SetCameraType(int h, int type)
{
    if (!check(h)) return 0;
    return type == LIB_TYPE ? ok() : fail(E_PARAM);
}

EXPORT int ArtThermo_SetCameraNumber(int h, int number)
{
    if (!check(h)) return 0;
    if (number < 0 || number >= CAMERAS) return fail(E_DISABLEDDEVICE);
    camera = number;
    return ok();
}

EXPORT int ArtThermo_IsCameraEnableA(int h, int index, char *name, int size)
{
    if (!check(h) || index < 0 || index >= CAMERAS) return 0;
    if (name && size > 0) {
#if LIB_TYPE == 3 || LIB_TYPE == 4 || (LIB_TYPE >= 9 && LIB_TYPE <= 12)
        snprintf(name, size, "Thermo%d-%d (%d.%d.%d.%d)", W, index + 1, ip[0], ip[1], ip[2], ip[3]);
#else
        snprintf(name, size, "Thermo%d-%d", W, index + 1);
#endif
    }
    return 1;
}

EXPORT int ArtThermo_SetParam(int h, int p, int value)
{
    if (!check(h)) return 0;
    if (p <= P_NONE || p >= P_COUNT || p == P_WIDTH || p == P_HEIGHT || p == P_FPS || p == P_RECMODE
        || p == P_PREVIEW || p == P_PAUSE || p == P_REC || (p == P_RANGE && (value < 0 || value > 2)))
        return fail(E_PARAM);
    pthread_mutex_lock(&lock);
    if (p == P_NUC_AUTO && value == 1 && param[p] != 1) last_nuc = now();
    param[p] = value;
    pthread_mutex_unlock(&lock);
    return ok();
}

EXPORT int ArtThermo_GetParam(int h, int p)
{
    if (!check(h)) return 0;
    if (p == P_WIDTH) return W;
    if (p == P_HEIGHT) return H;
    if (p == P_REC) return rec_file != NULL;
    if (p <= P_NONE || p >= P_COUNT) return fail(E_PARAM);
    return param[p];
}

EXPORT int ArtThermo_Preview(int h)
{
    if (!check(h)) return 0;
    pthread_mutex_lock(&lock);
    param[P_PAUSE] = 0;
    if (!running) {
        running = 1;
        fps_time = now();
        fps_frames = 0;
        if (pthread_create(&thread, NULL, capture_loop, NULL) != 0) {
            running = 0;
            pthread_mutex_unlock(&lock);
            return fail(E_CREATETHREAD);
        }
        started = 1;
    }
    param[P_PREVIEW] = 1;
    pthread_mutex_unlock(&lock);
    return ok();
}

EXPORT int ArtThermo_Close(int h)
{
    if (!check(h)) return 0;
    stop_capture();
    return ok();
}

EXPORT int ArtThermo_Start(int h)
{
    if (!check(h)) return 0;
    if (!param[P_PREVIEW]) return fail(E_CAPTURE);
    param[P_PAUSE] = 0;
    return ok();
}

EXPORT int ArtThermo_Pause(int h)
{
    if (!check(h)) return 0;
    if (!param[P_PREVIEW]) return fail(E_CAPTURE);
    pthread_mutex_lock(&lock);
    param[P_PAUSE] = 1;
    pthread_mutex_unlock(&lock);
    return ok();
}

EXPORT unsigned ArtThermo_OneShot(int h)
{
    unsigned id;
    if (!check(h)) return 0;
    pthread_mutex_lock(&lock);
    id = capture();
    pthread_mutex_unlock(&lock);
    ok();
    return id;
}

EXPORT unsigned ArtThermo_GetNewID(int h)
{
    if (!check(h)) return 0;
    return new_id;
}

/* Copies the frame of an ID in one of three forms: 0 counts, 1 temperature, 2 colour. */
static int copy_frame(int h, unsigned id, void *dst, long long size, int form)
{
    const uint16_t *raw;
    int x, y;
    if (!check(h)) return 0;
    if (!dst || size < (long long)N * (form == 0 ? 2 : form == 1 ? 4 : 3)) return fail(E_PARAM);
    pthread_mutex_lock(&lock);
    if ((raw = frame(id)) == NULL) {
        pthread_mutex_unlock(&lock);
        return fail(E_PARAM);
    }
    for (y = 0; y < H; y++)
        for (x = 0; x < W; x++)
            if (form == 0) ((uint16_t *)dst)[y * W + x] = data_at(raw, x, y);
            else if (form == 1) ((float *)dst)[y * W + x] = (float)to_temperature(data_at(raw, x, y));
            else color_at(raw, x, y, (unsigned char *)dst + (y * W + x) * 3);
    pthread_mutex_unlock(&lock);
    return ok();
}

EXPORT int ArtThermo_GetRaw(int h, unsigned id, void *p, long long size) { return copy_frame(h, id, p, size, 0); }
EXPORT int ArtThermo_GetTemperature(int h, unsigned id, void *p, long long size) { return copy_frame(h, id, p, size, 1); }
EXPORT int ArtThermo_GetColor(int h, unsigned id, void *p, long long size) { return copy_frame(h, id, p, size, 2); }

EXPORT int ArtThermo_Nuc(int h)
{
    if (!check(h)) return 0;
    pthread_mutex_lock(&lock);
    housing_at_nuc = housing();
    last_nuc = now();
    pthread_mutex_unlock(&lock);
    return ok();
}

EXPORT float ArtThermo_GetInternalTemperature(int h, int *read)
{
    if (!check(h)) return 0;
    if (read) *read = 1;
    ok();
    return (float)housing();
}

/* Unloading ends capture and the display connection. */
__attribute__((destructor)) static void unload(void)
{
    stop_capture();
    if (dpy) XCloseDisplay(dpy);
}

/* ---- Files ---- */

static void put32(FILE *f, uint32_t v) { fwrite(&v, 4, 1, f); }

/* Writes the AVI headers for a frame count; the movi list follows at offset 224. */
static void avi_header(FILE *f, long frames)
{
    uint32_t bytes = FRAME3, us = param[P_WAITTIME] > 0 ? param[P_WAITTIME] * 1000 : 33000;
    fseek(f, 0, SEEK_SET);
    fwrite("RIFF", 4, 1, f); put32(f, 216 + frames * (8 + bytes) + 8 + frames * 16); fwrite("AVI LIST", 8, 1, f);
    put32(f, 192); fwrite("hdrlavih", 8, 1, f); put32(f, 56);
    put32(f, us); put32(f, bytes * (1000000 / us)); put32(f, 0); put32(f, 0x10); put32(f, frames); put32(f, 0); put32(f, 1);
    put32(f, bytes); put32(f, W); put32(f, H); put32(f, 0); put32(f, 0); put32(f, 0); put32(f, 0);
    fwrite("LIST", 4, 1, f); put32(f, 116); fwrite("strlstrh", 8, 1, f); put32(f, 56);
    fwrite("vidsDIB ", 8, 1, f); put32(f, 0); put32(f, 0); put32(f, 0); put32(f, us); put32(f, 1000000); put32(f, 0);
    put32(f, frames); put32(f, bytes); put32(f, (uint32_t)-1); put32(f, 0); put32(f, 0); put32(f, W | H << 16);
    fwrite("strf", 4, 1, f); put32(f, 40); put32(f, 40); put32(f, W); put32(f, H); put32(f, 1 | 24 << 16);
    put32(f, 0); put32(f, bytes); put32(f, 0); put32(f, 0); put32(f, 0); put32(f, 0);
    fwrite("LIST", 4, 1, f); put32(f, 4 + frames * (8 + bytes)); fwrite("movi", 4, 1, f);
}

/* Rows bottom first: counts (0), temperature as float (1), colour padded to 4 bytes (2). */
static void write_rows(FILE *f, const uint16_t *raw, int form)
{
    unsigned char line[W * 4 + 4] = { 0 };
    int x, y;
    for (y = H - 1; y >= 0; y--) {
        for (x = 0; x < W; x++)
            if (form == 0) ((uint16_t *)line)[x] = data_at(raw, x, y);
            else if (form == 1) ((float *)line)[x] = (float)to_temperature(data_at(raw, x, y));
            else color_at(raw, x, y, line + x * 3);
        fwrite(line, 1, form == 0 ? W * 2 : form == 1 ? W * 4 : ROW3, f);
    }
}

static void avi_close(void)
{
    long i;
    fseek(rec_file, 0, SEEK_END);
    fwrite("idx1", 4, 1, rec_file); put32(rec_file, avi_frames * 16);
    for (i = 0; i < avi_frames; i++) {
        fwrite("00db", 4, 1, rec_file); put32(rec_file, 0x10); put32(rec_file, 4 + i * (8 + FRAME3)); put32(rec_file, FRAME3);
    }
    avi_header(rec_file, avi_frames);
}

static void stop_recording(void)
{
    if (!rec_file) return;
    if (param[P_RECMODE] == REC_IMAGE) avi_close();
    fclose(rec_file);
    rec_file = NULL;
    param[P_RECMODE] = REC_NONE;
}

/* Called with the lock held for each new frame while recording. */
static void record_frame(const uint16_t *raw)
{
    if (param[P_RECMODE] == REC_IMAGE) {
        if ((avi_frames + 1) * (8 + FRAME3) > (long)param[P_AVIMAXSIZE] * 1024 * 1024) {
            stop_recording();
            return;
        }
        fwrite("00db", 4, 1, rec_file); put32(rec_file, FRAME3);
        avi_frames++;
    }
    write_rows(rec_file, raw, param[P_RECMODE] == REC_DATA ? 0 : param[P_RECMODE] == REC_T ? 1 : 2);
    fflush(rec_file);
}

EXPORT int ArtThermo_RecA(int h, const char *name, int mode)
{
    if (!check(h)) return 0;
    if (mode < REC_NONE || mode > REC_T) return fail(E_PARAM);
    pthread_mutex_lock(&lock);
    stop_recording();
    if (mode != REC_NONE) {
        if (!name || (rec_file = fopen(name, "wb")) == NULL) {
            pthread_mutex_unlock(&lock);
            return fail(E_FILENOTFOUND);
        }
        param[P_RECMODE] = mode;
        avi_frames = 0;
        if (mode == REC_IMAGE) avi_header(rec_file, 0);
    }
    pthread_mutex_unlock(&lock);
    return ok();
}

static FIBITMAP *image(const uint16_t *raw, int grey16)
{
    FIBITMAP *bmp = grey16 ? FreeImage_AllocateT(FIT_UINT16, W, H, 16, 0, 0, 0) : FreeImage_Allocate(W, H, 24, 0, 0, 0);
    int x, y;
    unsigned char bgr[3];
    for (y = 0; y < H; y++) {
        BYTE *line = FreeImage_GetScanLine(bmp, H - 1 - y);
        for (x = 0; x < W; x++)
            if (grey16) ((uint16_t *)line)[x] = data_at(raw, x, y);
            else {
                color_at(raw, x, y, bgr);
                line[x * 3 + FI_RGBA_BLUE] = bgr[0];
                line[x * 3 + FI_RGBA_GREEN] = bgr[1];
                line[x * 3 + FI_RGBA_RED] = bgr[2];
            }
    }
    return bmp;
}

EXPORT int ArtThermo_SaveA(int h, const char *name, int type)
{
    static const int formats[] = { FIF_BMP, -1, FIF_JPEG, FIF_JPEG, FIF_JPEG, FIF_PNG, FIF_TIFF, -1, FIF_PNG, FIF_TIFF };
    static const int flags[] = { 0, 0, JPEG_QUALITYSUPERB, JPEG_QUALITYNORMAL, JPEG_QUALITYBAD, 0, 0, 0, 0, 0 };
    const uint16_t *raw;
    FILE *f;
    FIBITMAP *bmp;
    int x, y, saved = 1;
    double t;
    if (!check(h)) return 0;
    if (!name || type < 0 || type > 13) return fail(E_PARAM);
    pthread_mutex_lock(&lock);
    if ((raw = frame(new_id)) == NULL) {
        pthread_mutex_unlock(&lock);
        return fail(E_CAPTURE);
    }
    if (type <= 9 && formats[type] >= 0) {
        bmp = image(raw, type >= 8);
        saved = FreeImage_Save((FREE_IMAGE_FORMAT)formats[type], bmp, name, flags[type]);
        FreeImage_Unload(bmp);
    } else if ((f = fopen(name, "wb")) == NULL) saved = 0;
    else {
        if (type == 1 || type == 7 || type == 13) write_rows(f, raw, type == 7 ? 0 : type == 13 ? 1 : 2);
        else
            for (y = H - 1; y >= 0; y--)
                for (x = 0; x < W; x++) {
                    t = round(to_temperature(data_at(raw, x, y)));
                    if (type == 12) put32(f, (uint32_t)(int32_t)t);
                    else fputc(type == 10 ? (t < -128 ? -128 : t > 127 ? 127 : (int)t) & 0xFF : t < 0 ? 0 : t > 255 ? 255 : (int)t, f);
                }
        saved = fclose(f) == 0;
    }
    pthread_mutex_unlock(&lock);
    return saved ? ok() : fail(E_FILENOTFOUND);
}

EXPORT int ArtThermo_SetTableA(int h, const char *name)
{
    FILE *f;
    double c, t, *counts = NULL, *temps = NULL;
    int n = 0;
    if (!check(h)) return 0;
    if (!name || (f = fopen(name, "r")) == NULL) return fail(E_FILENOTFOUND);
    while (fscanf(f, "%lf %lf", &c, &t) == 2) {
        counts = realloc(counts, (n + 1) * sizeof *counts);
        temps = realloc(temps, (n + 1) * sizeof *temps);
        if (n > 0 && c <= counts[n - 1]) break;
        counts[n] = c;
        temps[n++] = t;
    }
    fclose(f);
    if (n < 2) {
        free(counts);
        free(temps);
        return fail(E_FILENOTFOUND);
    }
    pthread_mutex_lock(&lock);
    free(table_counts);
    free(table_temp);
    table_counts = counts;
    table_temp = temps;
    table_len = n;
    pthread_mutex_unlock(&lock);
    return ok();
}

/* ---- LAN, GigE and table cameras ---- */

EXPORT int ArtThermo_SetIpAddress(int h, unsigned char a1, unsigned char a2, unsigned char a3, unsigned char a4)
{
    if (!check(h)) return 0;
    ip[0] = a1; ip[1] = a2; ip[2] = a3; ip[3] = a4;
    return ok();
}

EXPORT int ArtThermo_EnumDeviceA(int h, char *name)
{
    (void)name;
    if (!check(h)) return 0;
    ok();
    return CAMERAS;
}

EXPORT int ArtThermo_GetDeviceNameA(int h, int index, char *name, int size)
{
    const unsigned char *m;
    if (!check(h) || index < 0 || index >= CAMERAS) return 0;
    m = macs[index];
    if (name && size > 0) snprintf(name, size, "Thermo%dGigE %02X-%02X-%02X-%02X-%02X-%02X", W, m[0], m[1], m[2], m[3], m[4], m[5]);
    return 1;
}

EXPORT int ArtThermo_SetDeviceNumber(int h, int number)
{
    if (!check(h)) return 0;
    if (number < 0 || number >= CAMERAS) return fail(E_DISABLEDDEVICE);
    camera = number;
    return ok();
}

EXPORT int ArtThermo_ConnectToCamera(int h, const unsigned char *mac)
{
    int i;
    if (!check(h)) return 0;
    for (i = 0; mac && i < CAMERAS; i++)
        if (memcmp(mac, macs[i], 6) == 0) {
            camera = i;
            return ok();
        }
    return fail(E_DISABLEDDEVICE);
}

EXPORT int ArtThermo_SetOffsetValue(int h, uint16_t data, double value)
{
    if (!check(h)) return 0;
    offset[data] = value;
    offset_set[data] = 1;
    return ok();
}

EXPORT double ArtThermo_GetOffsetValue(int h, uint16_t data, int *found)
{
    if (!check(h)) return 0;
    if (found) *found = offset_set[data];
    return offset[data];
}

EXPORT int ArtThermo_SetThermoTable(int h, uint16_t data, double value)
{
    if (!check(h)) return 0;
    pthread_mutex_lock(&lock);
    thermo[data] = value;
    thermo_set[data] = 1;
    pthread_mutex_unlock(&lock);
    return ok();
}

EXPORT double ArtThermo_GetThermoTable(int h, uint16_t data, int *found)
{
    if (!check(h)) return 0;
    if (found) *found = thermo_set[data];
    return thermo[data];
}
