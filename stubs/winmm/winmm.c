/* Stand-in for winmm.dll, the sound card, wired as a loop-back cable: what PlaySoundA plays
 * while an MCI alias records is what "save <alias> <file>" writes, at the wave-out volume.
 * Commands: open new type waveaudio alias A, set A ..., record A, status A mode, save A file,
 * close A. Anything else, or an unknown alias, returns an MCI error. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/time.h>

#define SND_ASYNC 0x1
#define ERR_UNRECOGNIZED 261
#define ERR_NO_DEVICE 263
#define ERR_FILE 275
#define ALIASES 8

typedef struct {
    char name[64];
    int used, recording;
    long rate, channels, bits;
    double started;
    char heard[1024];            /* the file played while recording ran */
} alias_t;

static alias_t aliases[ALIASES];
static char playing[1024];
static unsigned int volume = 0xFFFFFFFFu;

static double now(void)
{
    struct timeval t;
    gettimeofday(&t, NULL);
    return t.tv_sec + t.tv_usec / 1e6;
}

static alias_t *find(const char *name)
{
    for (int i = 0; i < ALIASES; i++)
        if (aliases[i].used && strcasecmp(aliases[i].name, name) == 0) return &aliases[i];
    return NULL;
}

/* The program names files the Windows way; here the separators become slashes. */
static void native_path(char *path)
{
    for (; *path; path++)
        if (*path == '\\') *path = '/';
}

static void put32(unsigned char *p, unsigned int v) { p[0] = v; p[1] = v >> 8; p[2] = v >> 16; p[3] = v >> 24; }

/* Writes the capture: the heard wave with its 16-bit samples scaled by the wave-out volume
 * (left by the low word, right by the high word), or silence as long as the recording ran. */
static int save(alias_t *a, const char *file)
{
    unsigned char *data = NULL;
    long size = 0;
    FILE *in = a->heard[0] ? fopen(a->heard, "rb") : NULL;
    if (in) {
        fseek(in, 0, SEEK_END);
        size = ftell(in);
        rewind(in);
        data = malloc(size);
        if (fread(data, 1, size, in) != (size_t)size) size = 0;
        fclose(in);
    }
    if (size > 44 && data[34] == 16) {
        int channels = data[22] | data[23] << 8;
        for (long i = 44; i + 1 < size; i += 2) {
            int ch = ((i - 44) / 2) % channels;
            double gain = ((ch ? volume >> 16 : volume) & 0xFFFF) / 65535.0;
            short s = (short)(data[i] | data[i + 1] << 8);
            s = (short)(s * gain);
            data[i] = s & 0xFF;
            data[i + 1] = (s >> 8) & 0xFF;
        }
    } else {
        long block = a->channels * a->bits / 8;
        long frames = (long)((now() - a->started) * a->rate);
        free(data);
        size = 44 + frames * block;
        data = calloc(size, 1);
        memcpy(data, "RIFF", 4); put32(data + 4, size - 8); memcpy(data + 8, "WAVEfmt ", 8);
        put32(data + 16, 16); data[20] = 1; data[22] = a->channels; put32(data + 24, a->rate);
        put32(data + 28, a->rate * block); data[32] = block; data[34] = a->bits;
        memcpy(data + 36, "data", 4); put32(data + 40, frames * block);
    }
    FILE *out = fopen(file, "wb");
    int ok = out && fwrite(data, 1, size, out) == (size_t)size;
    if (out) fclose(out);
    free(data);
    return ok ? 0 : ERR_FILE;
}

int mciSendStringA(const char *command, char *reply, int replyLength, int callback)
{
    char verb[32] = "", name[64] = "", rest[1024] = "";
    alias_t *a;
    (void)callback;
    if (sscanf(command, "%31s %63s %1023[^\n]", verb, name, rest) < 2) return ERR_UNRECOGNIZED;
    if (strcasecmp(verb, "open") == 0) {
        char *alias = strstr(rest, "alias ");
        if (!alias || find(alias + 6)) return ERR_UNRECOGNIZED;
        for (int i = 0; i < ALIASES; i++)
            if (!aliases[i].used) {
                memset(&aliases[i], 0, sizeof(alias_t));
                aliases[i].used = 1;
                sscanf(alias + 6, "%63s", aliases[i].name);
                aliases[i].rate = 11025; aliases[i].channels = 1; aliases[i].bits = 8;
                return 0;
            }
        return ERR_NO_DEVICE;
    }
    if (!(a = find(name))) return ERR_NO_DEVICE;
    if (strcasecmp(verb, "set") == 0) {
        char *p;
        if ((p = strstr(rest, "samplespersec "))) a->rate = atol(p + 14);
        if ((p = strstr(rest, "channels "))) a->channels = atol(p + 9);
        if ((p = strstr(rest, "bitspersample "))) a->bits = atol(p + 14);
        return 0;
    }
    if (strcasecmp(verb, "record") == 0) {
        a->recording = 1;
        a->started = now();
        strcpy(a->heard, playing);
        return 0;
    }
    if (strcasecmp(verb, "status") == 0) {
        if (reply && replyLength > 0)
            snprintf(reply, replyLength, "%s", a->recording ? "recording" : "stopped");
        return 0;
    }
    if (strcasecmp(verb, "save") == 0) {
        while (*rest == ' ') memmove(rest, rest + 1, strlen(rest));
        native_path(rest);
        return rest[0] ? save(a, rest) : ERR_UNRECOGNIZED;
    }
    if (strcasecmp(verb, "close") == 0) {
        a->used = 0;
        return 0;
    }
    return ERR_UNRECOGNIZED;
}

int mciGetErrorStringA(unsigned int error, char *text, unsigned int length)
{
    const char *message = error == ERR_NO_DEVICE ? "The device alias is not open."
        : error == ERR_FILE ? "The file could not be written."
        : error == ERR_UNRECOGNIZED ? "The command is not recognized." : "Unknown MCI error.";
    if (!text || length == 0) return 0;
    snprintf(text, length, "%s", message);
    return 1;
}

/* A null name stops the sound; a file that exists becomes the sound now playing and is heard
 * by every alias recording now. A synchronous sound is over when the call returns. */
unsigned int PlaySoundA(const char *name, void *module, unsigned int flags)
{
    FILE *f;
    char file[1024];
    (void)module;
    if (!name) {
        playing[0] = 0;
        return 1;
    }
    snprintf(file, sizeof file, "%s", name);
    native_path(file);
    if (!(f = fopen(file, "rb"))) return 0;
    fclose(f);
    for (int i = 0; i < ALIASES; i++)
        if (aliases[i].used && aliases[i].recording) snprintf(aliases[i].heard, sizeof aliases[i].heard, "%s", file);
    if (flags & SND_ASYNC) snprintf(playing, sizeof playing, "%s", file);
    else playing[0] = 0;
    return 1;
}

int waveOutGetVolume(int device, unsigned int *level)
{
    (void)device;
    *level = volume;
    return 0;
}

int waveOutSetVolume(int device, unsigned int level)
{
    (void)device;
    volume = level;
    return 0;
}
