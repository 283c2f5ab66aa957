/*
 * Stand-in for CanMsgLogger.dll, the native trace-file library declared by 023_LogWrapper
 * (LogWrapper.LogWrapper, the CML_* calls). Built as libCanMsgLogger.so, which Mono finds for
 * DllImport("CanMsgLogger.dll"). Only the calls the program makes are here.
 *
 * Formats (the caller names one when opening):
 *   1 ASC  the text trace format, read and written ("date"/"base"/"Begin Triggerblock" header,
 *          one event a line, "//" comment lines, CANFD lines for CAN FD channels).
 *   2 CSV  one frame a line under a header line (see CSV_HEADER), "//" comment lines.
 *   3 BLF  a binary format of another maker: NOT SUPPORTED. Opening it answers
 *          CML_ERR_WRONG_FILE_FORMAT (-2), which the callers turn into a message.
 * Modes: 1 read, 2 write (creates or truncates; 4 overwrite and 8 BLF compression add nothing).
 * Return codes are LogWrapper's: 0 ok, -2 format not supported, -3 not a log of that format,
 * -4 a line that doesn't parse (the next read goes on with the next line), -5 end of file,
 * -6 invalid handle, -7 file can't be opened, -8 bad parameter, -9 no free handle.
 * Strings come as 1-byte ANSI and must end with NUL; Windows '\' separators are taken as '/'.
 * BOOLs are 4-byte ints.
 */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <locale.h>
#include <pthread.h>

#define CML_ERR_OK 0
#define CML_ERR_WRONG_FILE_FORMAT -2
#define CML_ERR_BAD_LOG -3
#define CML_ERR_GENERAL -4
#define CML_ERR_EOF -5
#define CML_ERR_INVALID_HANDLE -6
#define CML_ERR_OPENING_FILE -7
#define CML_ERR_PARAM -8
#define CML_ERR_NOMEM -9

#define CML_MODE_READ 1
#define CML_MODE_WRITE 2
#define FORMAT_ASC 1
#define FORMAT_CSV 2

#define MAX_FILES 64
#define MAX_TOKENS 96

#define CSV_HEADER "Time,Channel,Id,Extended,Tx,Remote,ErrorFrame,FdChannel,FdFormat,BitRateSwitch,ErrorStateIndicator,Length,Data"

/* CANFD line flags: extended data length (FD format), bit rate switch, error state, remote */
#define FD_FLAG_RTR 0x10
#define FD_FLAG_EDL 0x1000
#define FD_FLAG_BRS 0x2000
#define FD_FLAG_ESI 0x4000

typedef struct {
    FILE *f;
    int format;
    int write;
    int idBase;     /* ASC "base hex" or "base dec" */
} LogFile;

static LogFile files[MAX_FILES];
static pthread_mutex_t filesLock = PTHREAD_MUTEX_INITIALIZER;
static locale_t cLocale;

static LogFile *get(int handle, int write)
{
    if (handle < 0 || handle >= MAX_FILES || files[handle].f == NULL || files[handle].write != write)
        return NULL;
    return &files[handle];
}

/* Numbers in the files are always written and read with '.' as decimal point. */
__attribute__((constructor)) static void makeCLocale(void)
{
    cLocale = newlocale(LC_ALL_MASK, "C", (locale_t)0);
}

static locale_t useC(void)
{
    return uselocale(cLocale);
}

static int dlcCode(int len)
{
    static const int sizes[] = { 12, 16, 20, 24, 32, 48 };
    int code = 9;
    if (len <= 8)
        return len;
    for (int i = 0; i < 6 && len > sizes[i]; i++)
        code++;
    return code;
}

int CML_OpenFile(const char *fileName, int format, int mode)
{
    char *path, *p;
    FILE *f;
    int handle, write = (mode & CML_MODE_WRITE) != 0;

    if (fileName == NULL || fileName[0] == '\0' || write == ((mode & CML_MODE_READ) != 0))
        return CML_ERR_PARAM;
    if (format != FORMAT_ASC && format != FORMAT_CSV)
        return CML_ERR_WRONG_FILE_FORMAT;

    path = strdup(fileName);
    if (path == NULL)
        return CML_ERR_NOMEM;
    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    f = fopen(path, write ? "w" : "r");
    free(path);
    if (f == NULL)
        return CML_ERR_OPENING_FILE;

    if (!write) {
        /* A text log holds no NUL bytes; a CSV log starts with its header line. */
        char head[512];
        size_t n = fread(head, 1, sizeof head - 1, f);
        head[n] = '\0';
        rewind(f);
        if (memchr(head, '\0', n) != NULL || (format == FORMAT_CSV && strncmp(head, "Time,", 5) != 0)) {
            fclose(f);
            return CML_ERR_BAD_LOG;
        }
    }

    pthread_mutex_lock(&filesLock);
    for (handle = 0; handle < MAX_FILES && files[handle].f != NULL; handle++)
        ;
    if (handle < MAX_FILES) {
        files[handle].f = f;
        files[handle].format = format;
        files[handle].write = write;
        files[handle].idBase = 16;
    }
    pthread_mutex_unlock(&filesLock);
    if (handle == MAX_FILES) {
        fclose(f);
        return CML_ERR_NOMEM;
    }

    if (write && format == FORMAT_ASC) {
        char date[64];
        time_t now = time(NULL);
        struct tm *tm = localtime(&now);
        strftime(date, sizeof date, "%a %b %d %I:%M:%S.000 ", tm);
        strftime(date + strlen(date), sizeof date - strlen(date), tm->tm_hour < 12 ? "am %Y" : "pm %Y", tm);
        fprintf(f, "date %s\nbase hex  timestamps absolute\ninternal events logged\n"
                   "Begin Triggerblock %s\n", date, date);
    } else if (write) {
        fprintf(f, "%s\n", CSV_HEADER);
    }
    return handle;
}

int CML_CloseFile(int FileHandle)
{
    LogFile *lf = get(FileHandle, 0);
    if (lf == NULL)
        lf = get(FileHandle, 1);
    if (lf == NULL)
        return CML_ERR_INVALID_HANDLE;
    if (lf->write && lf->format == FORMAT_ASC)
        fprintf(lf->f, "End TriggerBlock\n");
    fclose(lf->f);
    pthread_mutex_lock(&filesLock);
    lf->f = NULL;
    pthread_mutex_unlock(&filesLock);
    return CML_ERR_OK;
}

/* Each non-empty line of the comment becomes a "//" line. */
int CML_LogComment(int FileHandle, const char *Comment)
{
    LogFile *lf = get(FileHandle, 1);
    const char *line, *end;
    if (lf == NULL)
        return CML_ERR_INVALID_HANDLE;
    if (Comment == NULL)
        return CML_ERR_PARAM;
    for (line = Comment; *line; line = *end ? end + 1 : end) {
        int len;
        end = line + strcspn(line, "\r\n");
        len = (int)(end - line);
        if (len == 0)
            continue;
        fprintf(lf->f, "%s%.*s\n", strncmp(line, "//", 2) == 0 ? "" : "// ", len, line);
    }
    return CML_ERR_OK;
}

int CML_LogCanMessage(int FileHandle, double timeStamp, short channel, int msgId, int isExtended, int isTx,
                      int isRtr, unsigned char dlc, const unsigned char *data, int isFdChannel, int isFdFormat,
                      int isBitRateSwitch, int isErrorStateIndicator)
{
    LogFile *lf = get(FileHandle, 1);
    locale_t old;
    char id[16];
    int i;

    if (lf == NULL)
        return CML_ERR_INVALID_HANDLE;
    if (dlc > 64 || (dlc > 0 && data == NULL))
        return CML_ERR_PARAM;
    old = useC();
    if (lf->format == FORMAT_CSV) {
        fprintf(lf->f, "%.6f,%d,%X,%d,%d,%d,0,%d,%d,%d,%d,%d,", timeStamp, channel, (unsigned)msgId,
                isExtended != 0, isTx != 0, isRtr != 0, isFdChannel != 0, isFdFormat != 0,
                isBitRateSwitch != 0, isErrorStateIndicator != 0, dlc);
        for (i = 0; i < dlc; i++)
            fprintf(lf->f, i ? " %02X" : "%02X", data[i]);
    } else if (!isFdChannel && !isFdFormat && dlc <= 8) {
        snprintf(id, sizeof id, "%X%s", (unsigned)msgId, isExtended ? "x" : "");
        fprintf(lf->f, "%11.6f %-2d %-15s %s   %s %X", timeStamp, channel, id, isTx ? "Tx" : "Rx",
                isRtr ? "r" : "d", dlc);
        for (i = 0; !isRtr && i < dlc; i++)
            fprintf(lf->f, " %02X", data[i]);
    } else {
        int flags = (isFdFormat ? FD_FLAG_EDL : 0) | (isBitRateSwitch ? FD_FLAG_BRS : 0)
                  | (isErrorStateIndicator ? FD_FLAG_ESI : 0) | (isRtr ? FD_FLAG_RTR : 0);
        snprintf(id, sizeof id, "%X%s", (unsigned)msgId, isExtended ? "x" : "");
        fprintf(lf->f, "%11.6f CANFD %3d %s %8s %d %d %X %2d", timeStamp, channel, isTx ? "Tx" : "Rx", id,
                isBitRateSwitch != 0, isErrorStateIndicator != 0, dlcCode(dlc), isRtr ? 0 : dlc);
        for (i = 0; !isRtr && i < dlc; i++)
            fprintf(lf->f, " %02X", data[i]);
        fprintf(lf->f, " %8d %4d %8X", 0, 0, flags);
    }
    fputc('\n', lf->f);
    uselocale(old);
    return CML_ERR_OK;
}

/* chipCode is the controller's error code capture, written as given after "ECC:". */
int CML_LogErrorFrame(int handle, double timeStamp, short channel, int isFdChannel, int chipCode)
{
    LogFile *lf = get(handle, 1);
    locale_t old;

    if (lf == NULL)
        return CML_ERR_INVALID_HANDLE;
    old = useC();
    if (lf->format == FORMAT_CSV)
        fprintf(lf->f, "%.6f,%d,0,0,0,0,1,%d,0,0,0,0,\n", timeStamp, channel, isFdChannel != 0);
    else if (isFdChannel)
        fprintf(lf->f, "%11.6f CANFD %3d Rx ErrorFrame ECC: %d\n", timeStamp, channel, chipCode);
    else
        fprintf(lf->f, "%11.6f %-2d ErrorFrame ECC: %d\n", timeStamp, channel, chipCode);
    uselocale(old);
    return CML_ERR_OK;
}

/* Whole-token number parsers: 0 when the token is not (only) a number. */
static int parseLong(const char *s, int base, long *value)
{
    char *end;
    *value = strtol(s, &end, base);
    return end != s && *end == '\0';
}

static int parseId(const char *s, int base, int *id, int *ext)
{
    char buf[16];
    long v;
    size_t n = strlen(s);
    if (n == 0 || n >= sizeof buf)
        return 0;
    strcpy(buf, s);
    *ext = buf[n - 1] == 'x' || buf[n - 1] == 'X';
    if (*ext)
        buf[n - 1] = '\0';
    if (!parseLong(buf, base, &v) || v < 0 || v > 0x1FFFFFFF)
        return 0;
    *id = (int)v;
    return 1;
}

static int parseData(char **tok, int ntok, int len, unsigned char *data)
{
    long v;
    if (ntok < len)
        return 0;
    for (int i = 0; i < len; i++) {
        if (!parseLong(tok[i], 16, &v) || v < 0 || v > 255)
            return 0;
        data[i] = (unsigned char)v;
    }
    return 1;
}

/* One ASC line: 1 a frame or error frame, 0 a line without one, CML_ERR_GENERAL if it doesn't parse. */
static int parseAsc(LogFile *lf, char *line, double *t, short *ch, int *id, int *ext, int *tx, int *rtr,
                    int *dlc, unsigned char *data, int *err, int *fdCh, int *fdf, int *brs, int *esi)
{
    char *tok[MAX_TOKENS], *save = NULL, *end;
    int n = 0;
    long v;

    for (char *s = strtok_r(line, " \t\r\n", &save); s != NULL && n < MAX_TOKENS; s = strtok_r(NULL, " \t\r\n", &save))
        tok[n++] = s;
    if (n == 0 || strncmp(tok[0], "//", 2) == 0 || !strcasecmp(tok[0], "date") || !strcasecmp(tok[0], "internal")
        || !strcasecmp(tok[0], "no") || !strcasecmp(tok[0], "Begin") || !strcasecmp(tok[0], "End"))
        return 0;
    if (!strcasecmp(tok[0], "base")) {
        lf->idBase = (n > 1 && !strcasecmp(tok[1], "dec")) ? 10 : 16;
        return 0;
    }
    *t = strtod(tok[0], &end);
    if (end == tok[0] || *end != '\0' || n < 3)
        return CML_ERR_GENERAL;

    if (!strcasecmp(tok[1], "CANFD")) {
        long fdLen, flags = FD_FLAG_EDL;
        int j = 5;
        *fdCh = 1;
        if (n < 5 || !parseLong(tok[2], 10, &v))
            return CML_ERR_GENERAL;
        *ch = (short)v;
        *tx = !strncasecmp(tok[3], "Tx", 2);
        if (!strcasecmp(tok[4], "ErrorFrame")) {
            *err = 1;
            return 1;
        }
        if (!parseId(tok[4], lf->idBase, id, ext))
            return CML_ERR_GENERAL;
        if (j < n && !parseLong(tok[j], 10, &v))
            j++;    /* symbolic name */
        if (n < j + 4 || !parseLong(tok[j + 3], 10, &fdLen) || fdLen < 0 || fdLen > 64)
            return CML_ERR_GENERAL;
        *brs = atoi(tok[j]) != 0;
        *esi = atoi(tok[j + 1]) != 0;
        if (!parseData(tok + j + 4, n - j - 4, (int)fdLen, data))
            return CML_ERR_GENERAL;
        if (n > j + 4 + fdLen + 2 && !parseLong(tok[j + 4 + fdLen + 2], 16, &flags))
            return CML_ERR_GENERAL;
        *fdf = (flags & FD_FLAG_EDL) != 0;
        *rtr = (flags & FD_FLAG_RTR) != 0;
        *dlc = (int)fdLen;
        return 1;
    }

    if (!parseLong(tok[1], 10, &v))
        return CML_ERR_GENERAL;
    *ch = (short)v;
    if (!strcasecmp(tok[2], "ErrorFrame")) {
        *err = 1;
        return 1;
    }
    if (n < 5 || !parseId(tok[2], lf->idBase, id, ext))
        return CML_ERR_GENERAL;
    *tx = !strncasecmp(tok[3], "Tx", 2);
    if (!strcasecmp(tok[4], "r")) {
        *rtr = 1;
        if (n > 5 && parseLong(tok[5], 16, &v) && v >= 0 && v <= 8)
            *dlc = (int)v;
        return 1;
    }
    if (strcasecmp(tok[4], "d") || n < 6 || !parseLong(tok[5], 16, &v) || v < 0 || v > 15)
        return CML_ERR_GENERAL;
    *dlc = v > 8 ? 8 : (int)v;
    return parseData(tok + 6, n - 6, *dlc, data) ? 1 : CML_ERR_GENERAL;
}

/* One CSV line, the columns of CSV_HEADER. */
static int parseCsv(char *line, double *t, short *ch, int *id, int *ext, int *tx, int *rtr, int *dlc,
                    unsigned char *data, int *err, int *fdCh, int *fdf, int *brs, int *esi)
{
    char *tok[MAX_TOKENS], *save = NULL;
    unsigned int uid;
    int chan, used, n = 0;

    line[strcspn(line, "\r\n")] = '\0';
    if (line[strspn(line, " \t")] == '\0' || strncmp(line, "//", 2) == 0 || strncmp(line, "Time,", 5) == 0)
        return 0;
    if (sscanf(line, "%lf,%d,%X,%d,%d,%d,%d,%d,%d,%d,%d,%d,%n", t, &chan, &uid, ext, tx, rtr, err, fdCh, fdf,
               brs, esi, dlc, &used) != 12 || *dlc < 0 || *dlc > 64 || uid > 0x1FFFFFFF)
        return CML_ERR_GENERAL;
    *ch = (short)chan;
    *id = (int)uid;
    for (char *s = strtok_r(line + used, " \t", &save); s != NULL && n < MAX_TOKENS; s = strtok_r(NULL, " \t", &save))
        tok[n++] = s;
    return parseData(tok, n, *dlc, data) ? 1 : CML_ERR_GENERAL;
}

/* Reads events until the next frame or error frame; data must hold 64 bytes. */
int CML_ReadNextMessage(int FileHandle, double *timeStamp, short *channel, int *msgId, int *isExtended, int *isTx,
                        int *isRtr, int *dlc, unsigned char *data, int *errorFrame, int *isFdChannel,
                        int *isFdFormat, int *isBitRateSwitch, int *isErrorStateIndicator)
{
    LogFile *lf = get(FileHandle, 0);
    char *line = NULL;
    size_t size = 0;
    int result = 0;

    if (lf == NULL)
        return CML_ERR_INVALID_HANDLE;
    if (data == NULL)
        return CML_ERR_PARAM;
    locale_t old = useC();
    while (result == 0) {
        if (getline(&line, &size, lf->f) < 0) {
            result = CML_ERR_EOF;
            break;
        }
        *timeStamp = 0;
        *channel = 0;
        *msgId = *isExtended = *isTx = *isRtr = *dlc = *errorFrame = 0;
        *isFdChannel = *isFdFormat = *isBitRateSwitch = *isErrorStateIndicator = 0;
        memset(data, 0, 64);
        if (lf->format == FORMAT_CSV)
            result = parseCsv(line, timeStamp, channel, msgId, isExtended, isTx, isRtr, dlc, data, errorFrame,
                              isFdChannel, isFdFormat, isBitRateSwitch, isErrorStateIndicator);
        else
            result = parseAsc(lf, line, timeStamp, channel, msgId, isExtended, isTx, isRtr, dlc, data, errorFrame,
                              isFdChannel, isFdFormat, isBitRateSwitch, isErrorStateIndicator);
    }
    uselocale(old);
    free(line);
    return result == 1 ? CML_ERR_OK : result;
}
