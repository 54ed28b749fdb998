/* Stand-in for the handheld's bbappapi.dll (printer, barcode reader, card reader, CDMA phone),
 * built as libbbappapi.so for 001_CydevikSELVEMEX under Mono. It holds the entry points that 001's
 * public wrappers reach and does the device's work on files in DEVICE_DIR (default ./device):
 *   printer.txt    printer output, appended: the text as sent ("[opt 0x10]" before text printed
 *                  with options), "[barcode 0x49 h=75 w=3 align=2] DATA", "[bitmap FILE WxH opt=0]",
 *                  "[feed to mark]"
 *   barcode.txt    queued scans, one a line: DATA, or TYPE<TAB>DATA (TYPE a symbology byte, e.g.
 *                  0x1A); each read takes the first line (callback and polling mode alike)
 *   barcode.xml    the scanner parameters, written by XmlFileSave
 *   card.txt       queued swipes, one a line: TRACK1|TRACK2|TRACK3 (empty tracks allowed)
 *   sms-inbox.txt  received SMS not read yet, one a line: YYYY-MM-DD HH:MM:SS<TAB>NUMBER<TAB>TEXT;
 *                  ReadNewSMS moves the first to sms-read.txt, which ReadOldSMS reads by index (0 =
 *                  oldest)
 *   voicemail.txt  queued voice-mail notices, same line format (ReadVoiceSMS)
 *   sms-outbox.txt sent SMS: TIME<TAB>TO<TAB>CALLBACK<TAB>PRIORITY<TAB>TEXT
 *   ring.txt       queued incoming calls, one number a line (PickUp answers the first)
 *   calls.txt      call log: TIME<TAB>dial|answer|hangup<TAB>NUMBER
 *   phone-number.txt  the phone's own number (GetPhoneNumber)
 * Return codes follow the wrappers: 0 = success for printer, barcode and card reader (6 / 16 / 1
 * for a handle that is not open, 87 / 12 for a refused parameter), TRUE = success for the phone
 * and XmlFileSave. Window-message delivery (Barcode.SetClientHandle, phone notifications) cannot
 * work here and is refused or ignored. */
#include "standin.h"
#include <unistd.h>

/* Counts the non-empty lines of a device file; copies line `index` into out and, when `take` is
 * set, removes it from the file. */
static int lines(const char *name, int index, char *out, size_t n, int take)
{
    char path[1024], *buf = NULL;
    int count = 0;
    pthread_mutex_lock(&lock);
    FILE *f = fopen(dev_file(name, path), "rb");
    if (f) {
        fseek(f, 0, SEEK_END);
        long len = ftell(f);
        rewind(f);
        buf = malloc(len + 1);
        buf[fread(buf, 1, len, f)] = 0;
        fclose(f);
    }
    for (char *p = buf; p && *p; ) {
        size_t l = strcspn(p, "\r\n");
        char *next = p + l + strspn(p + l, "\r\n");
        if (l && count++ == index) {
            snprintf(out, n, "%.*s", (int)l, p);
            if (take && (f = fopen(path, "wb"))) {
                fwrite(buf, 1, p - buf, f);
                fputs(next, f);
                fclose(f);
            }
        }
        p = next;
    }
    free(buf);
    pthread_mutex_unlock(&lock);
    return count;
}

/* ---------------------------------------------------------------- printer */
#define ERROR_INVALID_HANDLE 6
#define ERROR_INVALID_PARAMETER 87
static handles printers;
static uint32_t density = 3, line_spacing = 24;
#define PRINTER(h) if (!is_open(&printers, h)) return ERROR_INVALID_HANDLE

uint32_t BBPrinterOpen(uint32_t reserved) { return open_handle(&printers); }
uint32_t BBPrinterClose(uint32_t h) { return close_handle(&printers, h) ? 0 : ERROR_INVALID_HANDLE; }
int32_t BBPrinterInit(uint32_t h) { PRINTER(h); density = 3; line_spacing = 24; return 0; }
uint32_t BBPrinterGetDensity(uint32_t h, uint32_t *v) { PRINTER(h); *v = density; return 0; }
uint32_t BBPrinterGetLineSpacing(uint32_t h, uint32_t *v) { PRINTER(h); *v = line_spacing; return 0; }

uint32_t BBPrinterSetDensity(uint32_t h, uint32_t v)
{
    PRINTER(h);
    if (v > 8) return ERROR_INVALID_PARAMETER;
    density = v;
    return 0;
}

uint32_t BBPrinterSetLineSpacing(uint32_t h, uint32_t v)
{
    PRINTER(h);
    if (v > 255) return ERROR_INVALID_PARAMETER;
    line_spacing = v;
    return 0;
}

uint32_t BBPrinterRegisterFontType(uint32_t h, uint32_t font)
{
    PRINTER(h);
    return font > 2 ? ERROR_INVALID_PARAMETER : 0;
}

uint32_t BBPrinterRegisterFontFromSet(uint32_t h, uint32_t set, uint32_t font)
{
    PRINTER(h);
    return set > 2 || font > 2 ? ERROR_INVALID_PARAMETER : 0;
}

int32_t BBPrinterPrint(uint32_t h, const char *text, uint32_t option)
{
    char tag[16] = "";
    PRINTER(h);
    if (!text || option > 0x3F) return ERROR_INVALID_PARAMETER;
    if (option) snprintf(tag, sizeof tag, "[opt 0x%02x]", option);
    return append("printer.txt", "%s%s", tag, text) ? 0 : ERROR_INVALID_HANDLE;
}

int32_t BBPrinterPrintBarcode(uint32_t h, const char *data, uint32_t height, uint32_t width, uint32_t system, uint32_t align)
{
    PRINTER(h);
    if (!data || !*data || system < 0x41 || system > 0x49 || system == 0x42 || width < 2 || width > 6
        || (align != 0 && align != 2 && align != 4))
        return ERROR_INVALID_PARAMETER;
    return append("printer.txt", "[barcode 0x%02x h=%u w=%u align=%u] %s\n", system, height, width, align, data)
        ? 0 : ERROR_INVALID_HANDLE;
}

int32_t BBPrinterPrintBitmap(uint32_t h, const char *file, uint32_t option)
{
    char path[1024];
    unsigned char head[26];
    PRINTER(h);
    FILE *f = fopen(ce_path(file, path), "rb");
    if (!f) return 2; /* ERROR_FILE_NOT_FOUND */
    size_t got = fread(head, 1, sizeof head, f);
    fclose(f);
    if (got < sizeof head || head[0] != 'B' || head[1] != 'M' || option > 3) return ERROR_INVALID_PARAMETER;
    int32_t w, hh;
    memcpy(&w, head + 18, 4);
    memcpy(&hh, head + 22, 4);
    return append("printer.txt", "[bitmap %s %dx%d opt=%u]\n", file, w, hh < 0 ? -hh : hh, option) ? 0 : ERROR_INVALID_HANDLE;
}

int32_t BBPrinterWaitUntilPrintEnd(uint32_t h) { PRINTER(h); return 0; }
int32_t BBPrinterFeedUntilMark(uint32_t h) { PRINTER(h); return append("printer.txt", "[feed to mark]\n") ? 0 : ERROR_INVALID_HANDLE; }

/* ---------------------------------------------------------------- barcode reader */
#define SC_ERR_BEEP 12
#define SC_ERR_NOBUFFER 15
#define SC_ERR_SCANCLOSE 16
#define SC_ERR_NOHANDLEGRABBER 19
static handles scanners;
static int scan_enabled = 1;
static uint8_t params[256][256]; /* [code][sub code]; sub code 0xFF = none */
#define SCANNER(h) if (!is_open(&scanners, h)) return SC_ERR_SCANCLOSE

int32_t BBBarcodeOpen(BOOL enableTrigger) { return open_handle(&scanners); }
int32_t BBBarcodeClose(int32_t h) { return close_handle(&scanners, h) ? 0 : SC_ERR_SCANCLOSE; }

/* Blocks up to 200 ms for a queued scan; 0 when one is waiting. */
int32_t BBBarcodeWaitReading(int32_t h)
{
    for (int i = 0; i < 20; i++) {
        SCANNER(h);
        if (scan_enabled && lines("barcode.txt", -1, NULL, 0, 0)) return 0;
        usleep(10000);
    }
    return SC_ERR_NOBUFFER;
}

int32_t BBBarcodeGetDecodeDataNType(int32_t h, char *buf, uint8_t *type, int32_t size, int32_t *read)
{
    char line[1100], *data = line, *tab;
    SCANNER(h);
    if (!scan_enabled || !lines("barcode.txt", 0, line, sizeof line, 1)) return SC_ERR_NOBUFFER;
    if ((tab = strchr(line, '\t'))) { *tab = 0; data = tab + 1; }
    if (type) *type = tab ? (uint8_t)strtol(line, NULL, 0) : 0;
    put(buf, size, data);
    int32_t len = strlen(data);
    *read = len < size ? len : (size > 0 ? size - 1 : 0);
    return 0;
}

int32_t BBBarcodeGetDecodeData(int32_t h, char *buf, int32_t size, int32_t *read)
{
    return BBBarcodeGetDecodeDataNType(h, buf, NULL, size, read);
}

int32_t BBBarcodeGetParameterEx(int32_t h, uint8_t code, uint8_t sub, uint8_t *v) { SCANNER(h); *v = params[code][sub]; return 0; }
int32_t BBBarcodeGetParameter(int32_t h, uint8_t code, uint8_t *v) { return BBBarcodeGetParameterEx(h, code, 0xFF, v); }
int32_t BBBarcodeSetParameterEx(int32_t h, uint8_t code, uint8_t sub, uint8_t v, BOOL permanent) { SCANNER(h); params[code][sub] = v; return 0; }
int32_t BBBarcodeSetParameter(int32_t h, uint8_t code, uint8_t v, BOOL permanent) { return BBBarcodeSetParameterEx(h, code, 0xFF, v, permanent); }
int32_t BBBarcodeSetDefault(int32_t h) { SCANNER(h); memset(params, 0, sizeof params); return 0; }
int32_t BBBarcodeScanEnable(int32_t h, BOOL enable) { SCANNER(h); scan_enabled = enable != 0; return 0; }
int32_t BBBarcodeSetLED(int32_t h, BOOL on) { SCANNER(h); return 0; }
int32_t BBBarcodeImagerLeaveLightsOn(int32_t h, BOOL on) { SCANNER(h); return 0; }
int32_t BBBarcodeSetVirtualWedge(int32_t h, BOOL on) { SCANNER(h); return 0; }
int32_t BBBarcodeSetClientHandle(int32_t h, void *hwnd) { return SC_ERR_NOHANDLEGRABBER; } /* no window messages here */
int32_t BBBarcodeReleaseClientHandle(int32_t h) { SCANNER(h); return 0; }
int32_t BBBarcodeSetPreamble(const char *s) { return 0; }
int32_t BBBarcodeSetPostamble(const char *s) { return 0; }
int32_t BBBarcodeSetPrefix(const char *s) { return 0; }
int32_t BBBarcodeSetSuffix(const char *s) { return 0; }
int32_t BBBarcodeSetOutputMode(BOOL useClipboard) { return 0; }
int32_t BBBarcodeSetVolume(int32_t volume) { return 0; }

int32_t BBBarcodeSetBeep(int32_t h, int32_t duration, BOOL high, int32_t count)
{
    SCANNER(h);
    return duration < 0 || duration > 7 || count < 1 || count > 9 ? SC_ERR_BEEP : 0;
}

BOOL BBBarcodeXmlFileSave(int32_t h)
{
    char path[1024];
    if (!is_open(&scanners, h)) return 0;
    pthread_mutex_lock(&lock);
    FILE *f = fopen(dev_file("barcode.xml", path), "w");
    if (f) {
        fputs("<BarcodeParameters>\n", f);
        for (int c = 0; c < 256; c++)
            for (int s = 0; s < 256; s++)
                if (params[c][s]) fprintf(f, "  <Param code=\"0x%02X\" sub=\"0x%02X\" value=\"%u\"/>\n", c, s, params[c][s]);
        fputs("</BarcodeParameters>\n", f);
        fclose(f);
    }
    pthread_mutex_unlock(&lock);
    return f != NULL;
}

/* ---------------------------------------------------------------- card reader */
static handles cardreaders;
static char swipe[1024]; /* the last swipe: TRACK1|TRACK2|TRACK3 */

/* Copies track t (1..3) of the last swipe; its length, or -1 when it is empty. */
static int track(uint32_t t, char *out, size_t n)
{
    const char *p = swipe;
    for (uint32_t i = 1; i < t && p; i++) if ((p = strchr(p, '|'))) p++;
    size_t l = p && t ? strcspn(p, "|") : 0;
    if (!l) return -1;
    if (out) snprintf(out, n, "%.*s", (int)l, p);
    return l;
}

uint32_t BBCardReaderOpen(uint32_t reserved) { return open_handle(&cardreaders); }
int32_t BBCardReaderClose(uint32_t h) { return close_handle(&cardreaders, h) ? 0 : 1; }
uint32_t BBCardReaderStopAsyncReadData(uint32_t h) { return is_open(&cardreaders, h) ? 0 : 1; }

/* Takes the next queued swipe; track 0 gives the whole swipe. The caller's buffer holds 1024. */
uint32_t BBCardReaderReadString(uint32_t h, uint32_t t, char *data)
{
    char line[1024];
    if (!is_open(&cardreaders, h) || !lines("card.txt", 0, line, sizeof line, 1)) return 1;
    pthread_mutex_lock(&lock);
    snprintf(swipe, sizeof swipe, "%s", line);
    pthread_mutex_unlock(&lock);
    if (t) return track(t, data, 1024) < 0;
    put(data, 1024, line);
    return 0;
}

int32_t BBCardReaderGetReadTrack(uint32_t h, uint32_t *mask)
{
    if (!is_open(&cardreaders, h)) return 1;
    *mask = 0;
    for (uint32_t t = 1; t <= 3; t++) if (track(t, NULL, 0) >= 0) *mask |= 1u << (t - 1);
    return 0;
}

uint32_t BBCardReaderReadCardData(uint32_t h, uint32_t t, char *buf, int32_t *size)
{
    if (!is_open(&cardreaders, h) || *size <= 0) return 1;
    int l = track(t, buf, *size);
    if (l < 0) return 1;
    *size = l;
    return 0;
}

/* ---------------------------------------------------------------- phone */
static handles phones;
static uint32_t volume = 3, sms_volume = 3, ring_volume = 3, transaction;
static char party[64], callback_number[64];
static int in_call;
#define PHONE(h) if (!is_open(&phones, h)) return 0

static int valid_number(const char *n)
{
    return n && *n && strlen(n) < sizeof party && strspn(n, "0123456789+*#") == strlen(n);
}

static BOOL log_call(const char *what)
{
    char t[20];
    now(t, NULL);
    return append("calls.txt", "%s\t%s\t%s\n", t, what, party);
}

/* Fills the caller's time, number and text from an SMS line TIME<TAB>NUMBER<TAB>TEXT. */
static BOOL sms(const char *line, SYSTEMTIME *st, char *num, uint32_t nnum, char *msg, uint32_t nmsg)
{
    struct tm tm = {0};
    const char *t1 = strchr(line, '\t'), *t2 = t1 ? strchr(t1 + 1, '\t') : NULL;
    if (!t2 || !strptime(line, "%Y-%m-%d %H:%M:%S", &tm)) return 0;
    tm.tm_isdst = -1;
    mktime(&tm);
    if (st) to_systemtime(&tm, st);
    snprintf(callback_number, sizeof callback_number, "%.*s", (int)(t2 - t1 - 1), t1 + 1);
    put(num, nnum, callback_number);
    put(msg, nmsg, t2 + 1);
    return 1;
}

uint32_t BBPhoneOpen(uint32_t hwnd, uint32_t notifyCode, uint32_t waitTime, uint32_t *result, uint32_t reserved)
{
    uint32_t h = open_handle(&phones);
    *result = h ? 0 : 1;
    return h;
}

uint32_t BBPhoneClose(uint32_t h) { return close_handle(&phones, h); }
BOOL BBPhoneSetVolume(uint32_t h, uint32_t v) { PHONE(h); volume = v; return 1; }
BOOL BBPhoneGetVolume(uint32_t h, uint32_t *v) { PHONE(h); *v = volume; return 1; }
BOOL BBPhoneSetSMSVolume(uint32_t h, uint32_t v) { PHONE(h); sms_volume = v; return 1; }
BOOL BBPhoneGetSMSVolume(uint32_t h, uint32_t *v) { PHONE(h); *v = sms_volume; return 1; }
BOOL BBPhoneSetRingVolume(uint32_t h, uint32_t v) { PHONE(h); ring_volume = v; return 1; }
BOOL BBPhoneGetRingVolume(uint32_t h, uint32_t *v) { PHONE(h); *v = ring_volume; return 1; }
BOOL BBPhoneGetModemState(uint32_t h, uint32_t *state) { PHONE(h); *state = in_call; return 1; }
BOOL BBPhoneIsRegistered(uint32_t h, uint32_t *reg) { PHONE(h); *reg = 1; return 1; }
BOOL BBPhoneGetRSSI(uint32_t h, uint32_t *rssi) { PHONE(h); *rssi = 31; return 1; }
BOOL BBPhoneIsTraffic(uint32_t h, uint32_t *grade, BOOL *traffic) { PHONE(h); *grade = 4; *traffic = in_call; return 1; }
BOOL BBPhoneGetRfSts(uint32_t h, char *dst, uint32_t n) { PHONE(h); put(dst, n, "OK"); return 1; }
BOOL BBPhoneGetModemVersion(uint32_t h, char *dst, uint32_t n) { PHONE(h); put(dst, n, "bbappapi stand-in"); return 1; }
BOOL BBPhoneGetSender(uint32_t h, char *dst, uint32_t n) { PHONE(h); put(dst, n, party); return *party != 0; }
BOOL BBPhoneGetCallbackNumber(uint32_t h, char *dst, uint32_t n) { PHONE(h); put(dst, n, callback_number); return *callback_number != 0; }
BOOL BBPhoneGetTime(uint32_t h, SYSTEMTIME *st) { PHONE(h); now(NULL, st); return 1; }
uint32_t BBCDMAGetLocalTime(SYSTEMTIME *st) { now(NULL, st); return 1; }

BOOL BBPhoneGetStateInfo(uint32_t h, char *dst, uint32_t n)
{
    PHONE(h);
    put(dst, n, lines("sms-inbox.txt", -1, NULL, 0, 0) ? "REG SMS" : "REG");
    return 1;
}

BOOL BBPhoneGetPhoneNumber(uint32_t h, char *dst, uint32_t n)
{
    char line[64];
    PHONE(h);
    if (!lines("phone-number.txt", 0, line, sizeof line, 0)) return 0;
    put(dst, n, line);
    return 1;
}

BOOL BBPhoneGetRcvMsgCount(uint32_t h, uint32_t *received, uint32_t *unread)
{
    PHONE(h);
    *unread = lines("sms-inbox.txt", -1, NULL, 0, 0);
    *received = *unread + lines("sms-read.txt", -1, NULL, 0, 0);
    return 1;
}

BOOL BBPhoneReadNewSMS(uint32_t h, SYSTEMTIME *st, char *num, uint32_t nnum, char *msg, uint32_t nmsg)
{
    char line[1024];
    PHONE(h);
    if (!lines("sms-inbox.txt", 0, line, sizeof line, 1)) return 0;
    append("sms-read.txt", "%s\n", line);
    return sms(line, st, num, nnum, msg, nmsg);
}

BOOL BBPhoneReadOldSMS(uint32_t h, uint32_t index, SYSTEMTIME *st, char *num, uint32_t nnum, char *msg, uint32_t nmsg)
{
    char line[1024];
    PHONE(h);
    if (index >= 1u << 30 || lines("sms-read.txt", index, line, sizeof line, 0) <= (int)index) return 0;
    return sms(line, st, num, nnum, msg, nmsg);
}

BOOL BBPhoneReadVoiceSMS(uint32_t h, SYSTEMTIME *st, char *num, uint32_t nnum, char *msg, uint32_t nmsg, uint32_t *ti)
{
    char line[1024];
    PHONE(h);
    if (!lines("voicemail.txt", 0, line, sizeof line, 1)) return 0;
    *ti = ++transaction;
    return sms(line, st, num, nnum, msg, nmsg);
}

BOOL BBPhoneSendSMS(uint32_t h, const char *to, const char *callback, const char *msg, uint32_t priority)
{
    char t[20];
    PHONE(h);
    if (!valid_number(to) || !msg || priority > 3) return 0;
    now(t, NULL);
    return append("sms-outbox.txt", "%s\t%s\t%s\t%u\t%s\n", t, to, callback ? callback : "", priority, msg);
}

BOOL BBPhoneCallUp(uint32_t h, const char *number)
{
    PHONE(h);
    if (in_call || !valid_number(number)) return 0;
    snprintf(party, sizeof party, "%s", number);
    in_call = 1;
    return log_call("dial");
}

BOOL BBPhonePickUp(uint32_t h)
{
    char line[64];
    PHONE(h);
    if (in_call || !lines("ring.txt", 0, line, sizeof line, 1)) return 0;
    snprintf(party, sizeof party, "%s", line);
    in_call = 1;
    return log_call("answer");
}

BOOL BBPhoneHangUp(uint32_t h)
{
    PHONE(h);
    if (!in_call) return 0;
    in_call = 0;
    return log_call("hangup");
}
