/* Stand-in for the handheld's camera library bbcfdll.dll, built as libbbcfdll.so for
 * 001_CydevikSELVEMEX's Camera under Mono. There is no lens and no preview window: a capture
 * writes a 24-bit BMP test image of the requested size (864x640 or 1600x1200; rotated 90/270
 * swaps the sides) to the file the caller names (a CE path's backslashes become slashes), at once
 * in auto-save mode or on StoreCaptureImage in manual mode. The preview buffer gets a 16-bit
 * (RGB565) test frame of the preview size. Settings are checked against the driver's ranges.
 * Returns 0 = success, 1 = unknown error, 2 = invalid handle, 3 = invalid parameter. */
#include "standin.h"

#define OK 0
#define ERR_UNKNOWN 1
#define ERR_INVALID_HANDLE 2
#define ERR_INVALID_PARAMETER 3
static handles cameras;
static uint32_t preview_w, preview_h;
static struct { char file[1024]; uint32_t w, h; } pending; /* a manual-save capture not stored yet */
#define CAMERA(h) if (!is_open(&cameras, h)) return ERR_INVALID_HANDLE
#define RANGE(v, lo, hi) ((v) < (lo) || (v) > (hi) ? ERR_INVALID_PARAMETER : OK)

static uint32_t write_bmp(const char *file, uint32_t w, uint32_t h)
{
    char path[1024];
    uint32_t row = (w * 3 + 3) & ~3u, size = 54 + row * h;
    uint8_t head[54] = {'B', 'M'}, *line = calloc(1, row);
    uint32_t v[] = {size, 0, 54, 40, w, h};
    memcpy(head + 2, v, 4 * 6);
    head[26] = 1;  /* planes */
    head[28] = 24; /* bits per pixel */
    FILE *f = *file ? fopen(ce_path(file, path), "wb") : NULL;
    if (f) {
        fwrite(head, 1, sizeof head, f);
        for (uint32_t y = 0; y < h; y++) {
            for (uint32_t x = 0; x < w; x++) {
                line[x * 3] = 255 * x / w;
                line[x * 3 + 1] = 255 * y / h;
                line[x * 3 + 2] = 128;
            }
            fwrite(line, 1, row, f);
        }
        fclose(f);
    }
    free(line);
    return f ? OK : ERR_UNKNOWN;
}

uint32_t BBCameraOpenCS(void *clientHandle) { return open_handle(&cameras); }
uint32_t BBCameraCloseCS(uint32_t h) { return close_handle(&cameras, h) ? OK : ERR_INVALID_HANDLE; }

uint32_t BBCameraPreviewStartCS(uint32_t h, uint32_t x, uint32_t y, uint32_t w, uint32_t hh, uint32_t flip,
                                uint32_t effect, uint32_t wb, uint32_t bright, uint32_t sat, uint32_t cont, uint32_t zoom)
{
    CAMERA(h);
    if (!w || !hh || w % 4 || hh % 4 || RANGE(flip, 1, 4) || RANGE(effect, 0, 15) || RANGE(wb, 0, 5)
        || RANGE(bright, 1, 200) || RANGE(sat, 1, 200) || RANGE(cont, 1, 200) || RANGE(zoom, 1, 3))
        return ERR_INVALID_PARAMETER;
    preview_w = w;
    preview_h = hh;
    return OK;
}

uint32_t BBCameraGetRawDataStartCS(uint32_t h, uint32_t x, uint32_t y, uint32_t w, uint32_t hh, uint32_t flip,
                                   uint32_t effect, uint32_t wb, uint32_t bright, uint32_t sat, uint32_t cont, uint32_t zoom)
{
    return BBCameraPreviewStartCS(h, x, y, w, hh, flip, effect, wb, bright, sat, cont, zoom);
}

/* One preview frame, RGB565, preview width x height (no handle and no size are passed). */
uint32_t BBCameraGetAppPreviewBufferCS(uint8_t *buf)
{
    if (!buf || !preview_w) return ERR_UNKNOWN;
    for (uint32_t i = 0; i < preview_w * preview_h; i++) {
        uint16_t px = (uint16_t)((31 * (i % preview_w) / preview_w) << 11 | (63 * (i / preview_w) / preview_h) << 5 | 16);
        memcpy(buf + 2 * i, &px, 2);
    }
    return OK;
}

uint32_t BBCameraCaptureCS(uint32_t h, uint32_t w, uint32_t hh, uint32_t quality, char *file, uint32_t rotate,
                           uint32_t strobe, uint32_t saveMode, uint32_t isSaveFile)
{
    CAMERA(h);
    if (!((w == 864 && hh == 640) || (w == 1600 && hh == 1200)) || quality > 100 || rotate > 4 || saveMode > 1 || !file)
        return ERR_INVALID_PARAMETER;
    if (rotate == 2 || rotate == 4) { uint32_t t = w; w = hh; hh = t; }
    if (saveMode == 0) return isSaveFile ? write_bmp(file, w, hh) : OK;
    pthread_mutex_lock(&lock);
    snprintf(pending.file, sizeof pending.file, "%s", file);
    pending.w = w;
    pending.h = hh;
    pthread_mutex_unlock(&lock);
    return OK;
}

uint32_t BBCameraStoreCaptureImageCS(uint32_t h, uint32_t isSaveFile)
{
    CAMERA(h);
    if (!pending.w) return ERR_UNKNOWN;
    uint32_t r = isSaveFile ? write_bmp(pending.file, pending.w, pending.h) : OK;
    pending.w = 0;
    return r;
}

uint32_t BBCameraPreviewStopCS(uint32_t h) { CAMERA(h); return OK; }
uint32_t BBCameraPreviewPauseCS(uint32_t h) { CAMERA(h); return OK; }
uint32_t BBCameraPreviewResumeCS(uint32_t h) { CAMERA(h); return OK; }
uint32_t BBCameraRestartPreviewFromCaptureCS(uint32_t h) { CAMERA(h); return OK; }
uint32_t BBCameraGetRawDataStopCS(uint32_t h) { CAMERA(h); return OK; }
uint32_t BBCameraGetRawDataPauseCS(uint32_t h) { CAMERA(h); return OK; }
uint32_t BBCameraGetRawDataResumeCS(uint32_t h) { CAMERA(h); return OK; }
uint32_t BBCameraPreviewZoomCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 1, 3); }
uint32_t BBCameraGetRawDataZoomCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 1, 3); }
uint32_t BBCameraNightModeCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 1, 3); }
uint32_t BBCameraSetWhiteBalanceCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 0, 5); }
uint32_t BBCameraSetEffectCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 0, 15); }
uint32_t BBCameraSetFlipCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 1, 4); }
uint32_t BBCameraSetBrightnessCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 1, 200); }
uint32_t BBCameraSetContrastCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 1, 200); }
uint32_t BBCameraSetSaturationCS(uint32_t h, uint32_t v) { CAMERA(h); return RANGE(v, 1, 200); }
uint32_t BBCameraSetStrobeCS(uint32_t h, BOOL enable) { CAMERA(h); return OK; }
