/* Stand-in for libmp4v2.dll (the native MP4 library that src/libmp4v2.vb declares): a working
 * replacement with only the entry points the program calls. It keeps an in-memory model of each
 * open file (tracks, sample list, chapters, tags, cover art) and hands the real MP4 reading and
 * writing to Debian's libavformat/libavcodec/libavutil. Handles are small numbers, strings are
 * UTF-8, and pointers handed out stay owned by the library until the handle is closed. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <libavformat/avformat.h>
#include <libavutil/opt.h>

typedef struct { int src; int64_t pos; uint32_t size, dur; uint8_t *data; int sync; } Sample;
typedef struct { int64_t dur; char title[1025]; } Chapter;
enum { R_MEDIA, R_CHAPTERS };
typedef struct {
    uint32_t id, ts; char kind[5]; int role; uint32_t avgbr;
    AVCodecParameters *par;
    Sample *s; int n, cap;
} Track;
typedef struct {
    char *path; int writable, dirty;
    char *srcs[64]; int nsrc;
    Track *tr; int ntr;
    uint32_t mvts; uint64_t mvdur; int has_mvhd;
    char brand[5];
    AVDictionary *meta;
    uint8_t *cover; int coverlen;
    uint8_t *enc; int enclen;
    Chapter *ch; int nch; uint32_t chts;
    char *strs[32]; int nstr;
} File;

#define MAXH 256
static File *H[MAXH];
static File *Parked[16];

__attribute__((constructor)) static void quiet(void) { av_log_set_level(AV_LOG_ERROR); }
/* The program hands Windows paths ('\\' separators), as the real DLL takes them: use '/' here. */
static const char *unixpath(const char *p, char *buf)
{
    snprintf(buf, 4096, "%s", p ? p : "");
    for (char *c = buf; *c; c++) if (*c == '\\') *c = '/';
    return buf;
}
static File *get(int h) { return (h > 0 && h < MAXH) ? H[h] : NULL; }
static Track *trk(File *f, uint32_t id)
{
    for (int i = 0; f && i < f->ntr; i++) if (f->tr[i].id == id) return &f->tr[i];
    return NULL;
}
static Track *chaptrack(File *f)
{
    for (int i = 0; f && i < f->ntr; i++) if (f->tr[i].role == R_CHAPTERS) return &f->tr[i];
    return NULL;
}
static int newhandle(File *f)
{
    for (int i = 1; i < MAXH; i++) if (!H[i]) { H[i] = f; return i; }
    return 0;
}
static int addsrc(File *f, const char *p)
{
    for (int i = 0; i < f->nsrc; i++) if (!strcmp(f->srcs[i], p)) return i;
    if (f->nsrc == 64) return -1;
    f->srcs[f->nsrc] = strdup(p);
    return f->nsrc++;
}
static Track *addtrack(File *f, const char *kind, uint32_t ts)
{
    uint32_t id = 1;
    for (int i = 0; i < f->ntr; i++) if (f->tr[i].id >= id) id = f->tr[i].id + 1;
    f->tr = realloc(f->tr, (f->ntr + 1) * sizeof(Track));
    Track *t = &f->tr[f->ntr++];
    memset(t, 0, sizeof *t);
    t->id = id; t->ts = ts ? ts : 1000; memcpy(t->kind, kind, 4);
    t->par = avcodec_parameters_alloc();
    return t;
}
static Sample *addsample(Track *t)
{
    if (t->n == t->cap) { t->cap = t->cap ? t->cap * 2 : 1024; t->s = realloc(t->s, t->cap * sizeof(Sample)); }
    Sample *s = &t->s[t->n++];
    memset(s, 0, sizeof *s);
    return s;
}
static void freetrack(Track *t)
{
    for (int j = 0; j < t->n; j++) free(t->s[j].data);
    free(t->s); avcodec_parameters_free(&t->par);
}
static void freefile(File *f)
{
    if (!f) return;
    for (int i = 0; i < f->ntr; i++) freetrack(&f->tr[i]);
    for (int i = 0; i < f->nsrc; i++) free(f->srcs[i]);
    for (int i = 0; i < f->nstr; i++) free(f->strs[i]);
    free(f->tr); free(f->path); free(f->cover); free(f->enc); free(f->ch);
    av_dict_free(&f->meta);
    free(f);
}
static char *keep(File *f, char *s)
{
    if (f->nstr == 32) { free(f->strs[0]); memmove(f->strs, f->strs + 1, 31 * sizeof(char *)); f->nstr--; }
    return f->strs[f->nstr++] = s;
}
static uint64_t trackdur(Track *t)
{
    uint64_t d = 0;
    for (int i = 0; i < t->n; i++) d += t->s[i].dur;
    return d;
}

/* Text values arrive as managed Byte() arrays without a terminating zero. Mono passes the
 * pinned array itself, so its element count is the word just before the data (a one-dimensional
 * array has no bounds pointer before that); the text ends there or at a zero byte. */
static char *vbtext(const char *p)
{
    uint64_t bounds = *(const uint64_t *)(p - 16), n = *(const uint64_t *)(p - 8);
    size_t len = bounds == 0 && n < (1u << 24) ? strnlen(p, n) : strlen(p);
    char *s = malloc(len + 1);
    memcpy(s, p, len); s[len] = 0;
    return s;
}

/* ---- MP4 box helpers (for what libavformat does not expose: mvhd, Encoding Params, the
 * 'jpeg' sample entry name, and moving the moov box to the front) ---- */
static uint32_t rd32(const uint8_t *p) { return (uint32_t)p[0] << 24 | p[1] << 16 | p[2] << 8 | p[3]; }
static uint64_t rd64(const uint8_t *p) { return (uint64_t)rd32(p) << 32 | rd32(p + 4); }
static void wr32(uint8_t *p, uint32_t v) { p[0] = v >> 24; p[1] = v >> 16; p[2] = v >> 8; p[3] = v; }
static void wr64(uint8_t *p, uint64_t v) { wr32(p, v >> 32); wr32(p + 4, (uint32_t)v); }

/* First box of the given type among the sibling boxes in [p, end). */
static uint8_t *child(uint8_t *p, uint8_t *end, const char *type)
{
    while (p && p + 8 <= end) {
        uint32_t sz = rd32(p);
        if (sz < 8 || p + sz > end) return NULL;
        if (!memcmp(p + 4, type, 4)) return p;
        p += sz;
    }
    return NULL;
}
static uint8_t *kids(uint8_t *b) { return b + 8 + (!memcmp(b + 4, "meta", 4) ? 4 : 0); }
/* Follows a path such as "udta/meta/ilst" down from box b. */
static uint8_t *boxpath(uint8_t *b, const char *path)
{
    for (; b && *path; path += path[4] ? 5 : 4) b = child(kids(b), b + rd32(b), path);
    return b;
}

typedef struct { int64_t off, size; char type[5]; } TopBox;
/* Lists the top-level boxes of a file; returns their count. */
static int topboxes(FILE *fp, TopBox *tb, int max)
{
    uint8_t h[16]; int n = 0; int64_t off = 0;
    fseeko(fp, 0, SEEK_END); int64_t end = ftello(fp);
    while (n < max && off + 8 <= end) {
        fseeko(fp, off, SEEK_SET);
        if (fread(h, 1, 16, fp) < 8) break;
        int64_t sz = rd32(h);
        if (sz == 1) sz = (int64_t)rd64(h + 8); else if (sz == 0) sz = end - off;
        if (sz < 8) break;
        tb[n].off = off; tb[n].size = sz; memcpy(tb[n].type, h + 4, 4); tb[n].type[4] = 0;
        n++; off += sz;
    }
    return n;
}
static uint8_t *readbox(FILE *fp, TopBox *b)
{
    uint8_t *m = malloc(b->size);
    fseeko(fp, b->off, SEEK_SET);
    if (fread(m, 1, b->size, fp) != (size_t)b->size) { free(m); return NULL; }
    return m;
}
static uint8_t *readmoov(FILE *fp, TopBox *mv)
{
    TopBox tb[64]; int n = topboxes(fp, tb, 64);
    for (int i = 0; i < n; i++) if (!strcmp(tb[i].type, "moov")) { *mv = tb[i]; return readbox(fp, mv); }
    return NULL;
}

/* Reads the movie header and the iTunes "Encoding Params" freeform tag. */
static void loadboxes(File *f)
{
    FILE *fp = fopen(f->path, "rb"); TopBox mv;
    if (!fp) return;
    uint8_t *m = readmoov(fp, &mv);
    fclose(fp);
    if (!m) return;
    uint8_t *h = child(m + 8, m + mv.size, "mvhd");
    if (h) {
        f->has_mvhd = 1;
        if (h[8] == 1) { f->mvts = rd32(h + 28); f->mvdur = rd64(h + 32); }
        else { f->mvts = rd32(h + 20); f->mvdur = rd32(h + 24); }
    }
    uint8_t *ilst = boxpath(m, "udta/meta/ilst");
    for (uint8_t *p = ilst ? ilst + 8 : NULL; p && (p = child(p, ilst + rd32(ilst), "----")); p += rd32(p)) {
        uint8_t *e = p + rd32(p), *nm = child(p + 8, e, "name"), *d = child(p + 8, e, "data");
        if (nm && d && rd32(nm) == 12 + 15 && !memcmp(nm + 12, "Encoding Params", 15) && rd32(d) >= 16) {
            free(f->enc); f->enclen = rd32(d) - 16;
            f->enc = malloc(f->enclen + 1); memcpy(f->enc, d + 16, f->enclen);
        }
    }
    free(m);
}

/* Reads the file's tracks, sample tables, chapters, tags and cover art through libavformat. */
static File *load(const char *path)
{
    AVFormatContext *ic = NULL; AVDictionary *o = NULL;
    av_dict_set(&o, "ignore_editlist", "1", 0);
    int r = avformat_open_input(&ic, path, av_find_input_format("mov"), &o);
    av_dict_free(&o);
    if (r < 0) return NULL;
    File *f = calloc(1, sizeof *f);
    f->path = strdup(path); f->mvts = 1000; strcpy(f->brand, "M4A ");
    addsrc(f, path);
    AVDictionaryEntry *e = av_dict_get(ic->metadata, "major_brand", NULL, 0);
    if (e && strlen(e->value) >= 3) snprintf(f->brand, 5, "%-4s", e->value);
    av_dict_copy(&f->meta, ic->metadata, 0);
    av_dict_set(&f->meta, "major_brand", NULL, 0);
    av_dict_set(&f->meta, "minor_version", NULL, 0);
    av_dict_set(&f->meta, "compatible_brands", NULL, 0);
    av_dict_set(&f->meta, "Encoding Params", NULL, 0);
    int ci = -1; /* index of the chapter text track */
    for (unsigned i = 0; i < ic->nb_streams; i++) {
        AVStream *st = ic->streams[i];
        int ne = avformat_index_get_entries_count(st);
        if ((st->disposition & AV_DISPOSITION_ATTACHED_PIC) && st->id == 0) {
            if (!f->cover && st->attached_pic.size) {
                f->coverlen = st->attached_pic.size; f->cover = malloc(f->coverlen);
                memcpy(f->cover, st->attached_pic.data, f->coverlen);
            }
            continue;
        }
        enum AVMediaType ty = st->codecpar->codec_type;
        const char *kind = ty == AVMEDIA_TYPE_AUDIO ? "soun" : ty == AVMEDIA_TYPE_VIDEO ? "vide" : "text";
        Track *t = addtrack(f, kind, st->time_base.den);
        t->id = st->id;
        avcodec_parameters_copy(t->par, st->codecpar);
        int64_t total = st->duration > 0 ? st->duration : 0;
        for (int j = 0; j < ne; j++) {
            const AVIndexEntry *ie = avformat_index_get_entry(st, j);
            Sample *s = addsample(t);
            s->pos = ie->pos; s->size = ie->size; s->sync = !!(ie->flags & AVINDEX_KEYFRAME);
            if (j + 1 < ne) s->dur = avformat_index_get_entry(st, j + 1)->timestamp - ie->timestamp;
            else s->dur = total > ie->timestamp ? total - ie->timestamp : 0;
        }
        if (!strcmp(kind, "text") && ci < 0 && st->codecpar->codec_tag == MKTAG('t', 'e', 'x', 't')) ci = f->ntr - 1;
    }
    for (int i = 0; ci < 0 && i < f->ntr; i++) /* else a text track that is not a subtitle track */
        if (!strcmp(f->tr[i].kind, "text") && f->tr[i].par->codec_id != AV_CODEC_ID_MOV_TEXT) ci = i;
    Track *chap = ci >= 0 ? &f->tr[ci] : NULL;
    f->chts = chap ? chap->ts : 1000;
    if (chap && ic->nb_chapters) chap->role = R_CHAPTERS;
    if (ic->nb_chapters) {
        f->ch = calloc(ic->nb_chapters, sizeof(Chapter)); f->nch = ic->nb_chapters;
        AVRational tb = { 1, f->chts };
        for (unsigned i = 0; i < ic->nb_chapters; i++) {
            AVChapter *c = ic->chapters[i];
            int64_t s = av_rescale_q(c->start, c->time_base, tb);
            int64_t en = av_rescale_q(i + 1 < ic->nb_chapters ? ic->chapters[i + 1]->start : c->end, c->time_base, tb);
            f->ch[i].dur = en > s ? en - s : 0;
            AVDictionaryEntry *te = av_dict_get(c->metadata, "title", NULL, 0);
            if (te) snprintf(f->ch[i].title, 1024, "%s", te->value);
        }
    }
    avformat_close_input(&ic);
    loadboxes(f);
    return f;
}

/* Replaces del bytes at offset at of the moov buffer by len new bytes, and corrects the sizes of
 * the enclosing boxes whose offsets are in chain. */
static uint8_t *splice(uint8_t *m, int64_t *size, const int64_t *chain, int n, int64_t at, int64_t del,
                       const uint8_t *ins, int64_t len)
{
    int64_t d = len - del;
    if (d > 0) m = realloc(m, *size + d);
    memmove(m + at + len, m + at + del, *size - at - del);
    memcpy(m + at, ins, len);
    *size += d;
    for (int i = 0; i < n; i++) wr32(m + chain[i], rd32(m + chain[i]) + d);
    return m;
}
static uint32_t tkhdid(uint8_t *trak)
{
    uint8_t *t = child(trak + 8, trak + rd32(trak), "tkhd");
    return !t ? 0 : t[8] == 1 ? rd32(t + 28) : rd32(t + 20);
}

/* After muxing (moov last in the file, so it may grow): names chapter image sample entries 'jpeg'
 * as QuickTime expects and lists them in the audio track's chapter reference, writes the tool
 * tag that was set (the muxer puts its own name there), gives the chapter track the timescale it
 * was created with and the audio track's esds the average bit rate that was set (the muxer uses the
 * movie timescale and the bit rate it measures), and adds the Encoding Params tag. */
static int fixup(File *f, const char *tmp)
{
    FILE *fp = fopen(tmp, "r+b"); TopBox mv;
    if (!fp) return 0;
    uint8_t *m = readmoov(fp, &mv), ids[64]; int nid = 0;
    if (!m) { fclose(fp); return 0; }
    for (uint8_t *t = m + 8; (t = child(t, m + mv.size, "trak")); t += rd32(t)) {
        uint8_t *sd = boxpath(t, "mdia/minf/stbl/stsd");
        if (!sd || rd32(sd) < 24 || memcmp(sd + 20, "mp4v", 4)) continue;
        uint8_t *en = sd + 16, *es = child(en + 86, en + rd32(en), "esds"), *p;
        if (!es) continue;
        p = es + 12; /* ES_Descriptor, then DecoderConfigDescriptor: its first byte is the object type */
        if (*p++ != 0x03) continue;
        while (*p++ & 0x80) ;
        p += 3;
        if (*p++ != 0x04) continue;
        while (*p++ & 0x80) ;
        if (*p != 0x6C) continue;
        memcpy(en + 4, "jpeg", 4);
        if (nid < 60) { wr32(ids + nid, tkhdid(t)); nid += 4; }
    }
    for (uint8_t *t = m + 8; nid && (t = child(t, m + mv.size, "trak")); t += rd32(t)) {
        uint8_t *hd = boxpath(t, "mdia/hdlr"), *ch = boxpath(t, "tref/chap");
        if (!hd || memcmp(hd + 16, "soun", 4) || !ch) continue;
        int64_t chain[] = { 0, t - m, boxpath(t, "tref") - m, ch - m };
        m = splice(m, &mv.size, chain, 4, ch + rd32(ch) - m, 0, ids, nid);
        break;
    }
    for (uint8_t *t = m + 8; f->nch && (t = child(t, m + mv.size, "trak")); t += rd32(t)) {
        /* the muxer writes the chapter text track in the movie timescale: put it in the one the
         * chapters were set in, rescaling the sample times (one stts entry per chapter) */
        uint8_t *md = boxpath(t, "mdia/mdhd"), *sd = boxpath(t, "mdia/minf/stbl/stsd"), *st = boxpath(t, "mdia/minf/stbl/stts");
        if (!md || !sd || !st || rd32(sd) < 24 || memcmp(sd + 20, "text", 4)) continue;
        uint32_t from = md[8] == 1 ? rd32(md + 28) : rd32(md + 20), n = 0;
        if (!from || from == f->chts) break;
        for (uint32_t k = 0; k < rd32(st + 12); k++) n += rd32(st + 16 + 8 * k);
        uint8_t *b = calloc(1, 16 + 8 * (size_t)n);
        wr32(b, 16 + 8 * n); memcpy(b + 4, "stts", 4); wr32(b + 12, n);
        int64_t cum = 0, prev = 0; uint32_t i = 0;
        for (uint32_t k = 0; k < rd32(st + 12); k++)
            for (uint32_t j = 0; j < rd32(st + 16 + 8 * k) && i < n; j++, i++) {
                int64_t now = av_rescale(cum += rd32(st + 20 + 8 * k), f->chts, from);
                wr32(b + 16 + 8 * i, 1); wr32(b + 20 + 8 * i, (uint32_t)(now - prev)); prev = now;
            }
        if (md[8] == 1) { wr32(md + 28, f->chts); wr64(md + 32, av_rescale(rd64(md + 32), f->chts, from)); }
        else { wr32(md + 20, f->chts); wr32(md + 24, (uint32_t)av_rescale(rd32(md + 24), f->chts, from)); }
        int64_t chain[] = { 0, t - m, boxpath(t, "mdia") - m, boxpath(t, "mdia/minf") - m, boxpath(t, "mdia/minf/stbl") - m };
        m = splice(m, &mv.size, chain, 5, st - m, rd32(st), b, 16 + 8 * (int64_t)n);
        free(b);
        break;
    }
    Track *au = NULL; /* the average bit rate set on the audio track goes in its esds */
    for (int i = 0; !au && i < f->ntr; i++) if (!strcmp(f->tr[i].kind, "soun")) au = &f->tr[i];
    for (uint8_t *t = m + 8; au && au->avgbr && (t = child(t, m + mv.size, "trak")); t += rd32(t)) {
        uint8_t *sd = boxpath(t, "mdia/minf/stbl/stsd"), *es, *p;
        if (!sd || rd32(sd) < 24 || memcmp(sd + 20, "mp4a", 4) || !(es = child(sd + 52, sd + 16 + rd32(sd + 16), "esds"))) continue;
        p = es + 12;
        if (*p++ != 0x03) continue;
        while (*p++ & 0x80) ;
        p += 3;
        if (*p++ != 0x04) continue;
        while (*p++ & 0x80) ;
        wr32(p + 9, au->avgbr); /* objectType, streamType, bufferSize, maxBitrate, avgBitrate */
        break;
    }
    uint8_t *ilst = boxpath(m, "udta/meta/ilst");
    AVDictionaryEntry *tool = av_dict_get(f->meta, "encoder", NULL, 0);
    if (ilst && tool) {
        int64_t chain[] = { 0, boxpath(m, "udta") - m, boxpath(m, "udta/meta") - m, ilst - m };
        uint8_t *old = child(ilst + 8, ilst + rd32(ilst), "\251too");
        uint32_t n = strlen(tool->value), add = 24 + n;
        uint8_t *b = malloc(add);
        wr32(b, add); memcpy(b + 4, "\251too", 4);
        wr32(b + 8, 16 + n); memcpy(b + 12, "data\0\0\0\1\0\0\0\0", 12); memcpy(b + 24, tool->value, n);
        m = splice(m, &mv.size, chain, 4, old ? old - m : ilst + rd32(ilst) - m, old ? rd32(old) : 0, b, add);
        free(b);
        ilst = boxpath(m, "udta/meta/ilst");
    }
    if (ilst && f->enc) {
        int64_t chain[] = { 0, boxpath(m, "udta") - m, boxpath(m, "udta/meta") - m, ilst - m };
        uint32_t add = 8 + 28 + 27 + 16 + f->enclen;
        uint8_t *b = malloc(add);
        wr32(b, add); memcpy(b + 4, "----", 4);
        wr32(b + 8, 28); memcpy(b + 12, "mean\0\0\0\0com.apple.iTunes", 24);
        wr32(b + 36, 27); memcpy(b + 40, "name\0\0\0\0Encoding Params", 23);
        wr32(b + 63, 16 + f->enclen); memcpy(b + 67, "data\0\0\0\0\0\0\0\0", 12);
        memcpy(b + 79, f->enc, f->enclen);
        m = splice(m, &mv.size, chain, 4, ilst + rd32(ilst) - m, 0, b, add);
        free(b);
    }
    fseeko(fp, mv.off, SEEK_SET);
    int ok = fwrite(m, 1, mv.size, fp) == (size_t)mv.size;
    free(m);
    return fclose(fp) == 0 && ok;
}

/* Width and height of a JPEG or PNG picture (the muxer wants them for the cover art stream). */
static void picsize(const uint8_t *p, int n, int *w, int *h)
{
    if (n > 24 && !memcmp(p, "\x89PNG", 4)) { *w = rd32(p + 16); *h = rd32(p + 20); return; }
    for (int i = 2; i + 9 < n && p[i] == 0xFF; i += 2 + (p[i + 2] << 8 | p[i + 3]))
        if (p[i + 1] >= 0xC0 && p[i + 1] <= 0xCF && p[i + 1] != 0xC4 && p[i + 1] != 0xC8 && p[i + 1] != 0xCC) {
            *h = p[i + 5] << 8 | p[i + 6]; *w = p[i + 7] << 8 | p[i + 8]; return;
        }
}

static AVStream *newstream(AVFormatContext *oc, Track *t)
{
    AVStream *st = avformat_new_stream(oc, NULL);
    avcodec_parameters_copy(st->codecpar, t->par);
    st->codecpar->codec_tag = 0;
    st->time_base = (AVRational){ 1, t->ts };
    return st;
}

/* Writes the model to its file through libavformat's mp4 muxer (to a temporary file that then
 * replaces the original, since unchanged samples are read from the original). */
static int commit(File *f)
{
    char tmp[4200];
    snprintf(tmp, sizeof tmp, "%s.mp4v2-tmp", f->path);
    AVFormatContext *oc = NULL;
    if (avformat_alloc_output_context2(&oc, NULL, "mp4", tmp) < 0) return 0;
    const char *dot = strrchr(f->path, '.');
    av_opt_set(oc->priv_data, "brand", dot && !strcasecmp(dot, ".m4b") ? "M4B " : f->brand, 0);
    av_opt_set_int(oc->priv_data, "movie_timescale", f->mvts ? f->mvts : 1000, 0);
    Track *tk[64]; AVStream *ost[64]; int nt = 0, ok = 1;
    for (int i = 0; i < f->ntr && nt < 64; i++) {
        Track *t = &f->tr[i];
        enum AVMediaType ty = t->par->codec_type;
        if (t->role == R_CHAPTERS || !t->n || (ty != AVMEDIA_TYPE_AUDIO && ty != AVMEDIA_TYPE_VIDEO && ty != AVMEDIA_TYPE_SUBTITLE)) continue;
        tk[nt] = t; ost[nt++] = newstream(oc, t);
    }
    AVStream *cov = NULL;
    if (f->cover) {
        cov = avformat_new_stream(oc, NULL);
        cov->codecpar->codec_type = AVMEDIA_TYPE_VIDEO;
        cov->codecpar->codec_id = f->coverlen > 4 && !memcmp(f->cover, "\x89PNG", 4) ? AV_CODEC_ID_PNG
                                : f->coverlen > 2 && !memcmp(f->cover, "BM", 2) ? AV_CODEC_ID_BMP : AV_CODEC_ID_MJPEG;
        picsize(f->cover, f->coverlen, &cov->codecpar->width, &cov->codecpar->height);
        cov->disposition = AV_DISPOSITION_ATTACHED_PIC;
        cov->time_base = (AVRational){ 1, 90000 };
    }
    av_dict_copy(&oc->metadata, f->meta, 0);
    AVRational ctb = { 1, f->chts ? f->chts : 1000 };
    int64_t at = 0;
    for (int i = 0; i < f->nch; i++) {
        AVChapter *c = av_mallocz(sizeof *c);
        c->id = i + 1; c->time_base = ctb; c->start = at; c->end = at += f->ch[i].dur;
        av_dict_set(&c->metadata, "title", f->ch[i].title, 0);
        av_dynarray_add(&oc->chapters, (int *)&oc->nb_chapters, c);
    }
    FILE *src[64] = { 0 };
    AVPacket *pkt = av_packet_alloc();
    if (avio_open(&oc->pb, tmp, AVIO_FLAG_WRITE) < 0) ok = 0;
    if (ok && avformat_write_header(oc, NULL) < 0) { avio_closep(&oc->pb); ok = 0; }
    if (ok && cov) {
        av_new_packet(pkt, f->coverlen); memcpy(pkt->data, f->cover, f->coverlen);
        pkt->stream_index = cov->index; pkt->flags = AV_PKT_FLAG_KEY;
        ok = av_write_frame(oc, pkt) >= 0;
    }
    int idx[64] = { 0 }; int64_t dts[64] = { 0 };
    while (ok) { /* interleave by time: always write the track that is furthest behind */
        int b = -1;
        for (int k = 0; k < nt; k++)
            if (idx[k] < tk[k]->n && (b < 0 || av_compare_ts(dts[k], (AVRational){ 1, tk[k]->ts }, dts[b], (AVRational){ 1, tk[b]->ts }) < 0)) b = k;
        if (b < 0) break;
        Sample *s = &tk[b]->s[idx[b]++];
        if (av_new_packet(pkt, s->size) < 0) { ok = 0; break; }
        if (s->data) memcpy(pkt->data, s->data, s->size);
        else {
            if (!src[s->src]) src[s->src] = fopen(f->srcs[s->src], "rb");
            if (!src[s->src] || fseeko(src[s->src], s->pos, SEEK_SET) || fread(pkt->data, 1, s->size, src[s->src]) != s->size) { ok = 0; break; }
        }
        AVRational tb = { 1, tk[b]->ts };
        pkt->stream_index = ost[b]->index;
        pkt->pts = pkt->dts = av_rescale_q(dts[b], tb, ost[b]->time_base);
        pkt->duration = av_rescale_q(dts[b] + s->dur, tb, ost[b]->time_base) - pkt->pts;
        pkt->flags = s->sync ? AV_PKT_FLAG_KEY : 0;
        dts[b] += s->dur;
        if (av_write_frame(oc, pkt) < 0) ok = 0;
    }
    av_packet_free(&pkt);
    for (int i = 0; i < 64; i++) if (src[i]) fclose(src[i]);
    if (oc->pb) { if (av_write_trailer(oc) < 0) ok = 0; avio_closep(&oc->pb); }
    avformat_free_context(oc);
    if (ok) ok = fixup(f, tmp) && rename(tmp, f->path) == 0;
    if (!ok) remove(tmp);
    return ok;
}

/* ---- opening and closing ---- */
int MP4Read(const char *filename, uint32_t verbosity)
{
    char b[4096]; filename = unixpath(filename, b);
    File *f = load(filename);
    return f ? newhandle(f) : 0;
}
int MP4Modify(const char *filename, uint32_t verbosity, uint32_t flags)
{
    char b[4096]; filename = unixpath(filename, b);
    File *f = NULL;
    for (int i = 0; i < 16; i++) /* a file created here whose tracks have no samples yet */
        if (Parked[i] && !strcmp(Parked[i]->path, filename)) { f = Parked[i]; Parked[i] = NULL; break; }
    if (!f) f = load(filename);
    if (!f) return 0;
    f->writable = 1;
    return newhandle(f);
}
int MP4CreateEx(const char *filename, uint32_t verbosity, uint32_t flags, int add_ftyp, int add_iods,
                const char *majorBrand, uint32_t minorVersion, const char **compatibleBrands, uint32_t count)
{
    char b[4096]; filename = unixpath(filename, b);
    File *f = calloc(1, sizeof *f);
    f->path = strdup(filename); f->writable = f->dirty = 1; f->mvts = 1000; f->chts = 1000;
    snprintf(f->brand, 5, "%-4s", majorBrand && *majorBrand ? majorBrand : "M4A");
    addsrc(f, filename);
    return newhandle(f);
}
static void closeh(int h)
{
    File *f = get(h);
    if (!f) return;
    H[h] = NULL;
    if (f->writable && f->dirty) {
        int empty = 0;
        for (int i = 0; i < f->ntr; i++) if (f->tr[i].role == R_MEDIA && !f->tr[i].n) empty = 1;
        if (empty) { /* nothing to mux yet: keep the model for the next MP4Modify of this path */
            FILE *fp = fopen(f->path, "ab"); if (fp) fclose(fp);
            for (int i = 0; i < 16; i++) if (!Parked[i]) { Parked[i] = f; f->dirty = 0; return; }
        }
        commit(f);
    }
    freefile(f);
}
void MP4Close(int h) { closeh(h); }
void MP4BasicClose(int h) { closeh(h); }

/* Moves the moov box in front of the media data (offsets in stco/co64 shifted accordingly). */
int MP4Optimize(const char *existing, const char *newname, uint32_t verbosity)
{
    char b1[4096], b2[4096]; existing = unixpath(existing, b1); newname = unixpath(newname, b2);
    FILE *in = fopen(existing, "rb");
    if (!in) return 0;
    TopBox tb[64]; int n = topboxes(in, tb, 64), mi = -1, di = -1;
    for (int i = 0; i < n; i++) {
        if (!strcmp(tb[i].type, "moov")) mi = i;
        if (!strcmp(tb[i].type, "mdat") && di < 0) di = i;
    }
    uint8_t *m = mi >= 0 ? readbox(in, &tb[mi]) : NULL;
    if (!m) { fclose(in); return 0; }
    int64_t shift = di >= 0 && di < mi ? tb[mi].size : 0;
    for (uint8_t *t = m + 8; shift && (t = child(t, m + tb[mi].size, "trak")); t += rd32(t)) {
        uint8_t *st = boxpath(t, "mdia/minf/stbl"), *c;
        if (!st) continue;
        if ((c = child(st + 8, st + rd32(st), "stco")))
            for (uint32_t k = 0, cnt = rd32(c + 12); k < cnt; k++) wr32(c + 16 + 4 * k, rd32(c + 16 + 4 * k) + (uint32_t)shift);
        if ((c = child(st + 8, st + rd32(st), "co64")))
            for (uint32_t k = 0, cnt = rd32(c + 12); k < cnt; k++) wr64(c + 16 + 8 * k, rd64(c + 16 + 8 * k) + shift);
    }
    FILE *out = fopen(newname, "wb");
    int ok = out != NULL;
    char *buf = malloc(1 << 20);
    for (int i = 0; ok && i <= n; i++) {
        int pick = i == n ? -1 : i;
        if (pick == (di >= 0 && di < mi ? di : mi)) ok = fwrite(m, 1, tb[mi].size, out) == (size_t)tb[mi].size;
        if (pick < 0 || pick == mi) continue;
        fseeko(in, tb[pick].off, SEEK_SET);
        for (int64_t left = tb[pick].size; ok && left > 0;) {
            size_t r = fread(buf, 1, left < (1 << 20) ? left : (1 << 20), in);
            ok = r > 0 && fwrite(buf, 1, r, out) == r; left -= r;
        }
    }
    free(buf); free(m); fclose(in);
    if (out && fclose(out)) ok = 0;
    return ok;
}

/* ---- tracks ---- */
uint32_t MP4FindTrackId(int h, uint16_t index, const char *type, uint8_t subType)
{
    File *f = get(h);
    for (int i = 0, k = 0; f && type && i < f->ntr; i++)
        if (!strncmp(f->tr[i].kind, type, 4) && k++ == index) return f->tr[i].id;
    return 0;
}
uint64_t MP4GetDuration(int h)
{
    File *f = get(h);
    if (!f) return 0;
    if (f->has_mvhd && !f->dirty) return f->mvdur;
    uint64_t d = 0;
    for (int i = 0; i < f->ntr; i++) {
        uint64_t x = av_rescale(trackdur(&f->tr[i]), f->mvts, f->tr[i].ts);
        if (x > d) d = x;
    }
    return d;
}
uint32_t MP4GetTimeScale(int h) { File *f = get(h); return f ? f->mvts : 0; }
int MP4SetTimeScale(int h, uint32_t v)
{
    File *f = get(h);
    if (!f || !f->writable || !v) return 0;
    f->mvts = v; f->dirty = 1;
    return 1;
}
void MP4ChangeMovieTimeScale(int h, uint32_t v) { MP4SetTimeScale(h, v); }
uint64_t MP4GetTrackDuration(int h, uint32_t id)
{
    File *f = get(h); Track *t = trk(f, id);
    if (!t) return 0;
    if (t->role == R_CHAPTERS) { uint64_t d = 0; for (int i = 0; i < f->nch; i++) d += f->ch[i].dur; return d; }
    return trackdur(t);
}
uint32_t MP4GetTrackTimeScale(int h, uint32_t id) { Track *t = trk(get(h), id); return t ? t->ts : 0; }
int MP4GetTrackNumberOfSamples(int h, uint32_t id)
{
    File *f = get(h); Track *t = trk(f, id);
    return !t ? 0 : t->role == R_CHAPTERS ? f->nch : t->n;
}
int MP4GetTrackBitRate(int h, uint32_t id)
{
    Track *t = trk(get(h), id);
    if (!t) return 0;
    if (t->par->bit_rate > 0) return (int)t->par->bit_rate;
    uint64_t bytes = 0, d = trackdur(t);
    for (int i = 0; i < t->n; i++) bytes += t->s[i].size;
    return d ? (int)(bytes * 8 * t->ts / d) : 0;
}
uint8_t MP4GetTrackEsdsObjectTypeId(int h, uint32_t id)
{
    Track *t = trk(get(h), id);
    if (!t) return 0;
    switch (t->par->codec_id) {
    case AV_CODEC_ID_AAC: return 0x40;
    case AV_CODEC_ID_MP3: return 0x6B;
    case AV_CODEC_ID_MJPEG: return 0x6C;
    default: return 0;
    }
}
/* Property names arrive as byte arrays; they are matched against the names the program uses. */
static int prop(const char *name, const char *known) { return name && !strncmp(name, known, strlen(known)); }
int MP4GetTrackIntegerProperty(int h, uint32_t id, const char *name, uint64_t *value)
{
    Track *t = trk(get(h), id);
    if (!t || !prop(name, "mdia.minf.stbl.stsd.*.sampleSize") || t->par->bits_per_coded_sample <= 0) return 0;
    *value = t->par->bits_per_coded_sample;
    return 1;
}
int MP4SetTrackIntegerProperty(int h, uint32_t id, const char *name, int64_t value)
{
    File *f = get(h); Track *t = trk(f, id);
    if (!t || !f->writable) return 0;
    if (prop(name, "mdia.minf.stbl.stsd.*.esds.decConfigDescr.avgBitrate")) {
        t->avgbr = (uint32_t)value; f->dirty = 1; /* fixup puts it in the esds the muxer writes */
        return 1;
    }
    if (prop(name, "mdia.minf.stbl.stsd.jpeg.width")) { t->par->width = (int)value; f->dirty = 1; return 1; }
    if (prop(name, "mdia.minf.stbl.stsd.jpeg.height")) { t->par->height = (int)value; f->dirty = 1; return 1; }
    if (t->par->codec_id == AV_CODEC_ID_MOV_TEXT && t->par->extradata_size >= 6) {
        if (prop(name, "mdia.minf.stbl.stsd.tx3g.horizontalJustification")) { t->par->extradata[4] = (uint8_t)value; f->dirty = 1; return 1; }
        if (prop(name, "mdia.minf.stbl.stsd.tx3g.verticalJustification")) { t->par->extradata[5] = (uint8_t)value; f->dirty = 1; return 1; }
    }
    return 0;
}
uint32_t MP4HaveTrackAtom(int h, uint32_t id, const char *atom)
{
    Track *t = trk(get(h), id); uint32_t tag;
    if (!t || !prop(atom, "mdia.minf.stbl.stsd.") || !(tag = t->par->codec_tag)) return 0;
    return !memcmp(atom + 20, &tag, 4);
}
uint32_t MP4CloneTrack(int srcH, uint32_t srcId, int dstH, uint32_t hintRef)
{
    File *d = get(dstH); Track *s = trk(get(srcH), srcId);
    if (!s || !d || !d->writable) return 0;
    Track *t = addtrack(d, s->kind, s->ts);
    avcodec_parameters_copy(t->par, s->par);
    d->dirty = 1;
    return t->id;
}
uint32_t MP4GetSampleDuration(int h, uint32_t id, uint32_t sampleId)
{
    Track *t = trk(get(h), id);
    if (!t || !t->n) return 0;
    return sampleId >= 1 && sampleId <= (uint32_t)t->n ? t->s[sampleId - 1].dur : 0;
}
int MP4CopySample(int srcH, uint32_t srcId, uint32_t sampleId, int dstH, uint32_t dstId, int64_t dur)
{
    File *sf = get(srcH), *df = get(dstH); Track *s = trk(sf, srcId), *d = trk(df, dstId);
    if (!s || !d || !df->writable || sampleId < 1 || sampleId > (uint32_t)s->n) return 0;
    Sample *from = &s->s[sampleId - 1];
    int src = from->data ? 0 : addsrc(df, sf->srcs[from->src]);
    if (src < 0) return 0;
    Sample *to = addsample(d);
    *to = *from; to->src = src;
    if (from->data) { to->data = malloc(from->size); memcpy(to->data, from->data, from->size); }
    if (dur >= 0) to->dur = (uint32_t)dur;
    df->dirty = 1;
    return 1;
}
int MP4WriteSample(int h, uint32_t id, const uint8_t *bytes, uint32_t n, int64_t dur, int64_t offset, int sync)
{
    File *f = get(h); Track *t = trk(f, id);
    if (!t || !f->writable || !bytes) return 0;
    Sample *s = addsample(t);
    s->data = malloc(n ? n : 1); memcpy(s->data, bytes, n);
    s->size = n; s->dur = dur > 0 ? (uint32_t)dur : 0; s->sync = sync;
    f->dirty = 1;
    return 1;
}
void ExtractTrack(int h, uint32_t id, int samplemode, uint32_t sampleId, const char *dst)
{
    char b[4096]; if (dst) dst = unixpath(dst, b);
    File *f = get(h); Track *t = trk(f, id);
    if (!t || !dst || sampleId < 1 || sampleId > (uint32_t)t->n) return;
    Sample *s = &t->s[sampleId - 1];
    uint8_t *buf = s->data;
    if (!buf) {
        FILE *in = fopen(f->srcs[s->src], "rb");
        buf = malloc(s->size ? s->size : 1);
        if (!in || fseeko(in, s->pos, SEEK_SET) || fread(buf, 1, s->size, in) != s->size) { free(buf); buf = NULL; }
        if (in) fclose(in);
    }
    FILE *out = buf ? fopen(dst, "wb") : NULL;
    if (out) { fwrite(buf, 1, s->size, out); fclose(out); }
    if (buf != s->data) free(buf);
}
char *MP4FileInfo(const char *filename, uint32_t trackid)
{
    char b[4096]; filename = unixpath(filename, b);
    File *f = load(filename);
    if (!f) return NULL;
    size_t cap = 256 + 160 * f->ntr; char *s = malloc(cap); size_t n = 0;
    n += snprintf(s + n, cap - n, "%s:\nTrack\tType\tInfo\n", filename);
    for (int i = 0; i < f->ntr; i++) {
        Track *t = &f->tr[i];
        if (trackid && t->id != trackid) continue;
        n += snprintf(s + n, cap - n, "%u\t%s\t%s, %.3f secs, %d kbps, %u Hz\n", t->id, t->kind,
                      avcodec_get_name(t->par->codec_id), t->ts ? (double)trackdur(t) / t->ts : 0.0,
                      (int)(t->par->bit_rate / 1000), t->ts);
    }
    freefile(f);
    return s;
}

/* ---- chapters ---- */
void MP4DeleteChapters(int h, uint32_t chapterTrackID, int deleteQT)
{
    File *f = get(h); Track *c;
    if (!f || !f->writable) return;
    while ((c = chaptrack(f))) { freetrack(c); *c = f->tr[--f->ntr]; }
    free(f->ch); f->ch = NULL; f->nch = 0; f->dirty = 1;
}
int MP4AddChapterTextTrack(int h, uint32_t refTrackId, uint32_t timescale)
{
    File *f = get(h);
    if (!f || !f->writable || !trk(f, refTrackId)) return 0;
    MP4DeleteChapters(h, 0, 1);
    Track *t = addtrack(f, "text", timescale);
    t->role = R_CHAPTERS; f->chts = t->ts;
    return (int)t->id;
}
void MP4AddChapter(int h, uint32_t chapterTrackId, uint64_t dur, const char *title)
{
    File *f = get(h); Track *t = trk(f, chapterTrackId);
    if (!t || t->role != R_CHAPTERS) return;
    f->ch = realloc(f->ch, (f->nch + 1) * sizeof(Chapter));
    Chapter *c = &f->ch[f->nch++];
    memset(c, 0, sizeof *c);
    c->dur = (int64_t)dur;
    if (title) { char *t = vbtext(title); snprintf(c->title, 1024, "%s", t); free(t); }
    f->dirty = 1;
}
int MP4FindChapterTrack(int h) { Track *t = chaptrack(get(h)); return t ? (int)t->id : 0; }
int MP4GetChapterCount(int h, uint32_t *count, int type)
{
    File *f = get(h);
    *count = f ? f->nch : 0;
    return !f || !f->nch ? 0 : chaptrack(f) ? 2 : 4;
}
int MP4GetSingleChapter(int h, uint32_t number, int64_t *dur, char **title, int type)
{
    File *f = get(h);
    if (!f || number < 1 || number > (uint32_t)f->nch) { *dur = 0; *title = NULL; return 0; }
    *dur = f->ch[number - 1].dur;
    *title = f->ch[number - 1].title;
    return chaptrack(f) ? 2 : 4;
}

/* ---- chapter image and URL tracks ---- */
uint32_t MP4AddChapterImageTrack(int h, uint32_t refTrackId, uint32_t timescale, int64_t sampleDuration,
                                 uint16_t width, uint16_t height, uint8_t videoType)
{
    File *f = get(h);
    if (!f || !f->writable || !trk(f, refTrackId)) return 0;
    Track *t = addtrack(f, "vide", timescale);
    t->par->codec_type = AVMEDIA_TYPE_VIDEO; t->par->codec_id = AV_CODEC_ID_MJPEG;
    t->par->codec_tag = MKTAG('j', 'p', 'e', 'g');
    t->par->width = width; t->par->height = height;
    f->dirty = 1;
    return t->id;
}
uint32_t MP4AddURLTrack(int h, uint32_t refTrackId, uint32_t timescale, uint16_t width, uint16_t height)
{
    /* a 3GPP timed-text (tx3g) track; its sample description: flags, justification, colour,
     * text box, default style and a font table with one font */
    static const uint8_t desc[] = { 0, 0, 0, 0, 1, 0xFF, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0,
        0, 0, 0, 0, 0, 1, 0, 0x12, 0xFF, 0xFF, 0xFF, 0xFF,
        0, 0, 0, 0x12, 'f', 't', 'a', 'b', 0, 1, 0, 1, 5, 'S', 'e', 'r', 'i', 'f' };
    File *f = get(h);
    if (!f || !f->writable || !trk(f, refTrackId)) return 0;
    Track *t = addtrack(f, "text", timescale);
    t->par->codec_type = AVMEDIA_TYPE_SUBTITLE; t->par->codec_id = AV_CODEC_ID_MOV_TEXT;
    t->par->width = width; t->par->height = height;
    t->par->extradata = av_mallocz(sizeof desc + AV_INPUT_BUFFER_PADDING_SIZE);
    memcpy(t->par->extradata, desc, sizeof desc); t->par->extradata_size = sizeof desc;
    wr32(t->par->extradata + 10, 0); wr32(t->par->extradata + 14, (uint32_t)height << 16 | width);
    f->dirty = 1;
    return t->id;
}

/* ---- iTunes tags ---- */
static int setmeta(int h, const char *key, char *value) /* takes value (malloc'd) */
{
    File *f = get(h);
    if (!f || !f->writable) { free(value); return 0; }
    av_dict_set(&f->meta, key, value, AV_DICT_DONT_STRDUP_VAL); f->dirty = 1;
    return 1;
}
static int getmeta(int h, const char *key, char **value)
{
    File *f = get(h); AVDictionaryEntry *e = f ? av_dict_get(f->meta, key, NULL, 0) : NULL;
    *value = e ? keep(f, strdup(e->value)) : NULL;
    return e != NULL;
}
#define TAG(Name, key) \
    int MP4SetMetadata##Name(int h, const char *v) { return v && setmeta(h, key, vbtext(v)); } \
    int MP4GetMetadata##Name(int h, char **v) { return getmeta(h, key, v); }
TAG(Name, "title") TAG(Artist, "artist") TAG(Album, "album") TAG(Composer, "composer")
TAG(Comment, "comment") TAG(Genre, "genre") TAG(AlbumArtist, "album_artist") TAG(ReleaseDate, "date")
TAG(Copyright, "copyright") TAG(Grouping, "grouping")
int MP4SetMetadataTool(int h, const char *v) { return v && setmeta(h, "encoder", vbtext(v)); }
int MP4SetMetadataMediaType(int h, uint8_t v) { char *b = malloc(8); snprintf(b, 8, "%u", v); return setmeta(h, "media_type", b); }
static int setpair(int h, const char *key, int n, int m)
{
    char *b = malloc(32);
    if (m > 0) snprintf(b, 32, "%d/%d", n, m); else snprintf(b, 32, "%d", n);
    return setmeta(h, key, b);
}
static int getpair(int h, const char *key, int *n, int *m)
{
    File *f = get(h); AVDictionaryEntry *e = f ? av_dict_get(f->meta, key, NULL, 0) : NULL;
    *n = *m = 0;
    if (!e) return 0;
    sscanf(e->value, "%d/%d", n, m);
    return 1;
}
int MP4SetMetadataTrack(int h, int n, int m) { return setpair(h, "track", n, m); }
int MP4GetMetadataTrack(int h, int *n, int *m) { return getpair(h, "track", n, m); }
int MP4SetMetadataDisk(int h, int n, int m) { return setpair(h, "disc", n, m); }
int MP4GetMetadataDisk(int h, int *n, int *m) { return getpair(h, "disc", n, m); }
int MP4SetMetadataCoverArt(int h, const uint8_t *art, uint32_t size)
{
    File *f = get(h);
    if (!f || !f->writable || !art || !size) return 0;
    free(f->cover); f->cover = malloc(size); memcpy(f->cover, art, size); f->coverlen = size;
    f->dirty = 1;
    return 1;
}
int MP4SetMetadataEncodingParams(int h, const uint8_t *p, uint32_t size)
{
    File *f = get(h);
    if (!f || !f->writable || !p) return 0;
    free(f->enc); f->enc = malloc(size + 1); memcpy(f->enc, p, size); f->enclen = size;
    f->dirty = 1;
    return 1;
}
int MP4GetMetadataEncodingParams(int h, uint8_t **p, uint32_t *size)
{
    File *f = get(h);
    *p = f ? f->enc : NULL; *size = f && f->enc ? f->enclen : 0;
    return *p != NULL;
}
