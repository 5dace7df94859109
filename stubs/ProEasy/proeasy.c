/* Stand-in for ProEasy.DLL, the server runtime's API DLL (and, through it, the stations).
 * Implements only the functions the parts' jobs call. Its "world" (project, device memory,
 * CF cards, SRAM backup data, error texts, log) is the folder named by PROEASY_WORLD; see README.md.
 *
 * Strings: a VB "ByRef String" marked LPStr arrives as char** (Mono passes the address of its
 * native copy, which lives in the marshalling wrapper's stack frame); a ByVal String or an
 * IntPtr arrives as char*. Both forms reach the same export, so IN() tells them apart by whether
 * the pointer lies in the calling thread's stack just above this frame. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdint.h>
#include <ctype.h>
#include <time.h>
#include <errno.h>
#include <dirent.h>
#include <unistd.h>
#include <fcntl.h>
#include <pthread.h>
#include <sys/stat.h>
#include <sys/file.h>
#include <sys/time.h>

#define API __attribute__((visibility("default")))

/* error codes returned by the stand-in (texts in <world>/errors.txt) */
#define E_PARAM     0xC0BF0001
#define E_NONODE    0xC0BF0002
#define E_NORESP    0xC0BF0003
#define E_NOCARD    0xC0BF0004
#define E_NOFILE    0xC0BF0005
#define E_CARDFULL  0xC0BF0006
#define E_LOCALFILE 0xC0BF0007
#define E_NOSYMBOL  0xC0BF0008
#define E_DEVICE    0xC0BF0009
#define E_NODATA    0xC0BF000A
#define E_HANDLE    0xC0BF000B
#define E_CACHE     0xC0BF000C
#define E_NOMACHINE 0xC0BF000E
#define E_NOTSUPP   0xC0BF0019
#define KIND_GROUP  0x8000

static pthread_mutex_t g_mx = PTHREAD_MUTEX_INITIALIZER;

/* ---------- strings in and out ---------- */
/* p is a char** when it lies just above this frame in the stack and holds NULL or a heap-like pointer */
static int is_ref(const void *p, uintptr_t sp)
{
    uintptr_t a = (uintptr_t)p, v;
    if (!(a > sp && a - sp < (1u << 20)) || (a & 7)) return 0;
    v = *(const uintptr_t *)p;
    return v == 0 || (v >= 0x10000 && v < ((uintptr_t)1 << 47) && !(v & 7));
}
static const char *IN(const void *p)
{
    volatile char probe = 0;
    uintptr_t sp = (uintptr_t)&probe;
    if (!p) return "";
    if (is_ref(p, sp)) {
        const char *s = *(const char *const *)p;
        return s ? s : "";
    }
    return (const char *)p;
}

static void OUT(void *p, const char *val)
{
    volatile char probe = 0;
    uintptr_t sp = (uintptr_t)&probe;
    if (!p) return;
    if (is_ref(p, sp)) {
        *(char **)p = strdup(val ? val : "");   /* Mono frees it after copying back */
    } else {
        strcpy((char *)p, val ? val : "");       /* a caller's buffer */
    }
}

static void cpyz(char *dst, size_t n, const char *src)
{
    memset(dst, 0, n);
    strncpy(dst, src ? src : "", n - 1);
}

/* ---------- world ---------- */
static const char *world(void)
{
    const char *w = getenv("PROEASY_WORLD");
    return (w && *w) ? w : ".";
}

static void wpath(char *out, size_t n, const char *rel)
{
    snprintf(out, n, "%s/%s", world(), rel);
}

/* split a line into tokens; "quoted text" is one token */
static int tokens(char *line, char **tok, int max)
{
    int n = 0;
    char *p = line;
    while (*p && n < max) {
        while (*p == ' ' || *p == '\t' || *p == '\r' || *p == '\n') p++;
        if (!*p || *p == '#') break;
        if (*p == '"') {
            char *d = ++p;
            tok[n++] = d;
            while (*p && *p != '"') *d++ = *p++;
            if (*p) p++;
            *d = 0;
        } else {
            tok[n++] = p;
            while (*p && *p != ' ' && *p != '\t' && *p != '\r' && *p != '\n') p++;
            if (*p) *p++ = 0;
        }
    }
    return n;
}

typedef struct Sym {
    char name[65], dev[258], comment[256];
    int kind, count;
    struct Sym *mem; int nmem;
} Sym;
typedef struct { char station[66], machine[66], name[66]; int global; Sym *sym; int nsym; } Sheet;
typedef struct { char station[66], name[66], driver[515]; } Machine;
typedef struct {
    char name[66], sysver[64];
    int type, offline, local, cfdiv, csvdate;
    unsigned char ip[4];
    long long cfsize;
} Station;

#define MAXN 256
static Station g_st[MAXN]; static int g_nst;
static Machine g_mc[MAXN]; static int g_nmc;
static Sheet g_sh[MAXN]; static int g_nsh;
static char g_title[512];
static time_t g_mtime = -1; static char g_loaded_for[1024];

static const char *KINDS[] = { "NULL", "Bit", "SignedWord", "UnsignedWord", "HexWord", "BCDWord",
    "SignedDWord", "UnsignedDWord", "HexDWord", "BCDDWord", "Float", "Real", "Str", "SignedByte", "UnsignedByte" };

static int parse_kind(const char *s)
{
    int i;
    if (!strcasecmp(s, "Group")) return KIND_GROUP;
    for (i = 0; i < 15; i++) if (!strcasecmp(s, KINDS[i])) return i;
    return (int)strtol(s, NULL, 0);
}

static int parse_type(const char *s)
{
    if (!strcasecmp(s, "Pro-Server") || !strcasecmp(s, "ProServer")) return 0;
    if (!strcasecmp(s, "AGP")) return 1;
    if (!strcasecmp(s, "GP")) return 2;
    if (!strcasecmp(s, "WinGP")) return 3;
    return atoi(s);
}

static const char *type_name(int t)
{
    switch (t) { case 0: return "Pro-Server"; case 1: return "AGP"; case 2: return "GP"; case 3: return "WinGP"; }
    return "unknown";
}

static void free_project(void)
{
    int i, j;
    for (i = 0; i < g_nsh; i++) {
        for (j = 0; j < g_sh[i].nsym; j++) free(g_sh[i].sym[j].mem);
        free(g_sh[i].sym);
    }
    g_nst = g_nmc = g_nsh = 0;
    g_title[0] = 0;
}

static void set_sym(Sym *s, char **t, int n)
{
    memset(s, 0, sizeof *s);
    cpyz(s->name, sizeof s->name, t[1]);
    cpyz(s->dev, sizeof s->dev, n > 2 ? t[2] : "");
    s->kind = n > 3 ? parse_kind(t[3]) : 2;
    s->count = n > 4 ? atoi(t[4]) : 1;
    cpyz(s->comment, sizeof s->comment, n > 5 ? t[5] : "");
}

/* (re)reads <world>/project.txt when it changed; call with g_mx held */
static void load_project(void)
{
    char path[1100], line[2048], *t[16];
    struct stat st;
    FILE *f;
    Sheet *cur = NULL;
    wpath(path, sizeof path, "project.txt");
    if (stat(path, &st) != 0) { free_project(); g_mtime = -1; return; }
    if (st.st_mtime == g_mtime && !strcmp(g_loaded_for, path)) return;
    free_project();
    g_mtime = st.st_mtime; cpyz(g_loaded_for, sizeof g_loaded_for, path);
    if (!(f = fopen(path, "r"))) return;
    while (fgets(line, sizeof line, f)) {
        int n = tokens(line, t, 16), i;
        if (n < 1) continue;
        if (!strcasecmp(t[0], "title") && n > 1) cpyz(g_title, sizeof g_title, t[1]);
        else if (!strcasecmp(t[0], "station") && n > 2 && g_nst < MAXN) {
            Station *s = &g_st[g_nst++];
            memset(s, 0, sizeof *s);
            cpyz(s->name, sizeof s->name, t[1]);
            s->type = parse_type(t[2]);
            s->cfsize = 64LL * 1024 * 1024;
            s->csvdate = 0x10;
            strcpy(s->sysver, "1.00");
            for (i = 3; i < n; i++) {
                if (!strcasecmp(t[i], "offline")) s->offline = 1;
                else if (!strncasecmp(t[i], "ip=", 3)) {
                    unsigned a = 0, b = 0, c = 0, d = 0;
                    sscanf(t[i] + 3, "%u.%u.%u.%u", &a, &b, &c, &d);
                    s->ip[0] = a; s->ip[1] = b; s->ip[2] = c; s->ip[3] = d;
                } else if (!strncasecmp(t[i], "local=", 6)) s->local = atoi(t[i] + 6);
                else if (!strncasecmp(t[i], "cfsize=", 7)) s->cfsize = atoll(t[i] + 7);
                else if (!strncasecmp(t[i], "cfdiv=", 6)) s->cfdiv = atoi(t[i] + 6);
                else if (!strncasecmp(t[i], "csvdate=", 8)) s->csvdate = (int)strtol(t[i] + 8, NULL, 0);
                else if (!strncasecmp(t[i], "version=", 8)) cpyz(s->sysver, sizeof s->sysver, t[i] + 8);
            }
        } else if (!strcasecmp(t[0], "machine") && n > 2 && g_nmc < MAXN) {
            Machine *m = &g_mc[g_nmc++];
            cpyz(m->station, sizeof m->station, t[1]);
            cpyz(m->name, sizeof m->name, t[2]);
            cpyz(m->driver, sizeof m->driver, n > 3 ? t[3] : "");
        } else if (!strcasecmp(t[0], "sheet") && n > 3 && g_nsh < MAXN) {
            char *dot;
            cur = &g_sh[g_nsh++];
            memset(cur, 0, sizeof *cur);
            dot = strchr(t[1], '.');
            if (dot) { *dot = 0; cpyz(cur->machine, sizeof cur->machine, dot + 1); }
            cpyz(cur->station, sizeof cur->station, t[1]);
            cpyz(cur->name, sizeof cur->name, t[2]);
            cur->global = !strcasecmp(t[3], "global");
        } else if (!strcasecmp(t[0], "symbol") && n > 1 && cur) {
            cur->sym = realloc(cur->sym, sizeof(Sym) * (cur->nsym + 1));
            set_sym(&cur->sym[cur->nsym++], t, n);
        } else if (!strcasecmp(t[0], "member") && n > 1 && cur && cur->nsym) {
            Sym *g = &cur->sym[cur->nsym - 1];
            g->mem = realloc(g->mem, sizeof(Sym) * (g->nmem + 1));
            set_sym(&g->mem[g->nmem++], t, n);
        }
    }
    fclose(f);
}

static Station *find_station(const char *name)
{
    int i;
    for (i = 0; i < g_nst; i++) if (!strcasecmp(g_st[i].name, name)) return &g_st[i];
    return NULL;
}

/* "Station" or "Station.Machine" -> station, machine (first machine when none is named) */
static Station *split_node(const char *node, char *machine)
{
    char st[256];
    const char *dot = strchr(node, '.');
    int i;
    Station *s;
    machine[0] = 0;
    if (dot) {
        snprintf(st, sizeof st, "%.*s", (int)(dot - node), node);
        cpyz(machine, 66, dot + 1);
    } else cpyz(st, sizeof st, node);
    s = find_station(st);
    if (s && !machine[0])
        for (i = 0; i < g_nmc; i++)
            if (!strcasecmp(g_mc[i].station, s->name)) { cpyz(machine, 66, g_mc[i].name); break; }
    return s;
}

static Machine *find_machine(const char *st, const char *m)
{
    int i;
    for (i = 0; i < g_nmc; i++)
        if (!strcasecmp(g_mc[i].station, st) && !strcasecmp(g_mc[i].name, m)) return &g_mc[i];
    return NULL;
}

/* a station the runtime can talk to: in the project and not offline */
static int reach(const char *node, Station **out)
{
    char m[66];
    Station *s;
    load_project();
    s = split_node(node, m);
    if (out) *out = s;
    if (!s || s->offline) return (int)E_NORESP;
    return 0;
}

/* ---------- error texts and log ---------- */
static int load_message(unsigned code, void *out)
{
    char path[1100], line[4096], *p;
    FILE *f;
    wpath(path, sizeof path, "errors.txt");
    if ((f = fopen(path, "r"))) {
        while (fgets(line, sizeof line, f)) {
            unsigned c;
            if (line[0] == '#') continue;
            c = (unsigned)strtoul(line, &p, 16);
            if (p == line || c != code) continue;
            while (*p == ' ' || *p == '\t') p++;
            p[strcspn(p, "\r\n")] = 0;
            fclose(f);
            OUT(out, p);
            return 0;
        }
        fclose(f);
    }
    snprintf(line, sizeof line, "Unknown error (0x%08X).", code);
    OUT(out, line);
    return (int)E_PARAM;
}

API int EasyLoadErrorMessageEx(int code, void *msg) { return load_message((unsigned)code, msg); }
API int EasyLoadErrorMessageExM(int h, int code, void *msg) { (void)h; return load_message((unsigned)code, msg); }

API int EasyOutputLog(unsigned char level, const void *prompt, const void *message)
{
    char path[1100], stamp[32], buf[8192];
    time_t now = time(NULL);
    FILE *f;
    strftime(stamp, sizeof stamp, "%Y-%m-%d %H:%M:%S", localtime(&now));
    snprintf(buf, sizeof buf, "%s [%u] %s %s\n", stamp, level, IN(prompt), IN(message));
    fputs(buf, stderr);
    if (getenv("PROEASY_WORLD")) {
        wpath(path, sizeof path, "log.txt");
        if ((f = fopen(path, "a"))) { fputs(buf, f); fclose(f); }
    }
    return 0;
}

/* ---------- CSV parameter text ---------- */
typedef struct { int used; char *text; size_t len, cap; char **fld; int nfld, pos; } Csv;
#define MAXCSV 64
static Csv g_csv[MAXCSV];

static void csv_add(Csv *c, const char *s)
{
    size_t n = strlen(s);
    if (c->len + n + 2 > c->cap) { c->cap = (c->len + n + 2) * 2; c->text = realloc(c->text, c->cap); }
    if (c->len) c->text[c->len++] = ',';
    memcpy(c->text + c->len, s, n);
    c->len += n;
    c->text[c->len] = 0;
}

static int csv_new(void)
{
    int i;
    for (i = 1; i < MAXCSV; i++)
        if (!g_csv[i].used) { memset(&g_csv[i], 0, sizeof(Csv)); g_csv[i].used = 1; return i; }
    return 0;
}

static Csv *csv_get(int h) { return (h > 0 && h < MAXCSV && g_csv[h].used) ? &g_csv[h] : NULL; }

static void csv_free(Csv *c)
{
    int i;
    for (i = 0; i < c->nfld; i++) free(c->fld[i]);
    free(c->fld); free(c->text);
    memset(c, 0, sizeof *c);
}

API int ToCSVStart(void)
{
    int h;
    pthread_mutex_lock(&g_mx);
    h = csv_new();
    if (h) { g_csv[h].text = calloc(1, 16); g_csv[h].cap = 16; }
    pthread_mutex_unlock(&g_mx);
    return h;
}

API int StrToCSV(int h, const void *data)
{
    Csv *c = csv_get(h);
    const char *s = IN(data);
    char *q, *d;
    if (!c) return (int)E_HANDLE;
    q = d = malloc(strlen(s) * 2 + 3);
    *d++ = '"';
    for (; *s; s++) { if (*s == '"') *d++ = '"'; *d++ = *s; }
    *d++ = '"'; *d = 0;
    csv_add(c, q);
    free(q);
    return 0;
}

API int ShortToCSV(int h, short v)
{
    char b[16];
    Csv *c = csv_get(h);
    if (!c) return (int)E_HANDLE;
    snprintf(b, sizeof b, "%d", v);
    csv_add(c, b);
    return 0;
}

API int LongToCSV(int h, int v)
{
    char b[16];
    Csv *c = csv_get(h);
    if (!c) return (int)E_HANDLE;
    snprintf(b, sizeof b, "%d", v);
    csv_add(c, b);
    return 0;
}

API int ToCSVEnd(int h, void *out)
{
    Csv *c = csv_get(h);
    if (!c) return (int)E_HANDLE;
    OUT(out, c->text ? c->text : "");
    csv_free(c);
    return 0;
}

API int CSVToStart(const void *data)
{
    const char *s = IN(data);
    int h;
    Csv *c;
    pthread_mutex_lock(&g_mx);
    h = csv_new();
    pthread_mutex_unlock(&g_mx);
    if (!h) return 0;
    c = &g_csv[h];
    while (*s) {
        char *f = malloc(strlen(s) + 1), *d = f;
        if (*s == '"') {
            s++;
            while (*s) {
                if (*s == '"') { if (s[1] == '"') { *d++ = '"'; s += 2; continue; } s++; break; }
                *d++ = *s++;
            }
            while (*s && *s != ',') s++;
        } else while (*s && *s != ',') *d++ = *s++;
        *d = 0;
        c->fld = realloc(c->fld, sizeof(char *) * (c->nfld + 1));
        c->fld[c->nfld++] = f;
        if (*s == ',') { s++; if (!*s) { c->fld = realloc(c->fld, sizeof(char *) * (c->nfld + 1)); c->fld[c->nfld++] = strdup(""); } }
    }
    return h;
}

static const char *csv_next(int *ph)
{
    Csv *c = ph ? csv_get(*ph) : NULL;
    if (!c || c->pos >= c->nfld) return NULL;
    return c->fld[c->pos++];
}

API int CSVToStr(int *ph, void *out)
{
    const char *f = csv_next(ph);
    if (!f) return (int)E_PARAM;
    OUT(out, f);
    return 0;
}

API int CSVToShort(int *ph, short *v)
{
    const char *f = csv_next(ph);
    if (!f || !v) return (int)E_PARAM;
    *v = (short)atoi(f);
    return 0;
}

API int CSVToLong(int *ph, int *v)
{
    const char *f = csv_next(ph);
    if (!f || !v) return (int)E_PARAM;
    *v = atoi(f);
    return 0;
}

/* returns the number of fields left unread (0 when the text was read to its end) */
API int CSVToEnd(int h)
{
    Csv *c = csv_get(h);
    int left;
    if (!c) return (int)E_HANDLE;
    left = c->nfld - c->pos;
    csv_free(c);
    return left;
}

/* ---------- device memory: <world>/memory.txt, lines "Station.Machine Address Value" ---------- */
typedef struct { char key[200]; unsigned short w; } Word;
static Word *g_mem; static int g_nmem, g_capmem;

/* "d00100" -> prefix "D", number 100, bit -1; "D100.3" -> bit 3 */
static int parse_dev(const char *dev, char *prefix, long *num, int *bit)
{
    int i = 0;
    const char *p = dev;
    char *e;
    if (*p == '[') { p = strchr(p, ']'); if (!p) return -1; p++; }
    while (isalpha((unsigned char)*p) || *p == '#') { if (i < 15) prefix[i++] = toupper((unsigned char)*p); p++; }
    prefix[i] = 0;
    if (!i || !isdigit((unsigned char)*p)) return -1;
    *num = strtol(p, &e, 10);
    *bit = -1;
    if (*e == '.') { *bit = (int)strtol(e + 1, &e, 10); if (*bit < 0 || *bit > 15) return -1; }
    while (*e == ' ') e++;   /* a fixed-length buffer's blank padding */
    return *e ? -1 : 0;
}

static void mem_key(char *key, const char *st, const char *m, const char *prefix, long num)
{
    char *p;
    snprintf(key, 200, "%s.%s %s%ld", st, m, prefix, num);
    for (p = key; *p; p++) *p = toupper((unsigned char)*p);
}

static Word *mem_find(const char *key)
{
    int i;
    for (i = g_nmem - 1; i >= 0; i--) if (!strcmp(g_mem[i].key, key)) return &g_mem[i];
    return NULL;
}

static void mem_set(const char *key, unsigned short w)
{
    Word *x = mem_find(key);
    if (!x) {
        if (g_nmem == g_capmem) { g_capmem = g_capmem ? g_capmem * 2 : 256; g_mem = realloc(g_mem, sizeof(Word) * g_capmem); }
        x = &g_mem[g_nmem++];
        cpyz(x->key, sizeof x->key, key);
    }
    x->w = w;
}

/* reads memory.txt again (other processes append their writes); call with g_mx held */
static int g_memlocked;   /* this process holds memory.txt's write lock */

static void mem_load(void)
{
    char path[1100], line[1024], *t[4], key[200], prefix[16];
    FILE *f;
    g_nmem = 0;
    wpath(path, sizeof path, "memory.txt");
    if (!(f = fopen(path, "r"))) return;
    if (!g_memlocked) flock(fileno(f), LOCK_SH);
    while (fgets(line, sizeof line, f)) {
        long num; int bit; char *dot;
        if (tokens(line, t, 4) < 3) continue;
        if (parse_dev(t[1], prefix, &num, &bit) || bit >= 0) continue;
        dot = strchr(t[0], '.');
        if (!dot) continue;
        *dot = 0;
        mem_key(key, t[0], dot + 1, prefix, num);
        mem_set(key, (unsigned short)strtol(t[2], NULL, 0));
    }
    if (!g_memlocked) flock(fileno(f), LOCK_UN);
    fclose(f);
}

static unsigned short mem_get(const char *st, const char *m, const char *prefix, long num)
{
    char key[200];
    Word *x;
    mem_key(key, st, m, prefix, num);
    x = mem_find(key);
    return x ? x->w : 0;
}

static int words_of(int kind)
{
    switch (kind) {
    case 6: case 7: case 8: case 9: case 10: return 2;
    case 11: return 4;
    default: return 1;
    }
}

static int bytes_of(int kind)
{
    switch (kind) {
    case 6: case 7: case 8: case 9: case 10: return 4;
    case 11: return 8;
    case 12: case 13: case 14: return 1;
    default: return 2;
    }
}

static long bcd_to(unsigned long v) { long r = 0, m = 1; while (v) { r += (v & 15) * m; m *= 10; v >>= 4; } return r; }
static unsigned long to_bcd(long v) { unsigned long r = 0; int s = 0; if (v < 0) v = -v; while (v && s < 32) { r |= (unsigned long)(v % 10) << s; v /= 10; s += 4; } return r; }

/* ---------- symbols ---------- */
typedef struct { Sheet *sheet; Sym *sym; long offset; } Ref;   /* offset in words */

static int sheet_visible(Sheet *s, const char *st, const char *m)
{
    if (strcasecmp(s->station, st)) return 0;
    return s->global || !strcasecmp(s->machine, m);
}

static long sym_words(Sym *s)
{
    long w = 0;
    int i;
    if (s->kind == KIND_GROUP) {
        for (i = 0; i < s->nmem; i++) w += sym_words(&s->mem[i]);
        return w * (s->count > 0 ? s->count : 1);
    }
    if (s->kind == 12) return ((s->count > 0 ? s->count : 1) + 1) / 2;
    return (long)words_of(s->kind) * (s->count > 0 ? s->count : 1);
}

static long sym_bytes(Sym *s)
{
    long b = 0;
    int i, n = s->count > 0 ? s->count : 1;
    if (s->kind == KIND_GROUP) { for (i = 0; i < s->nmem; i++) b += sym_bytes(&s->mem[i]); return b * n; }
    return (long)bytes_of(s->kind) * n;
}

/* "Sheet[.Symbol[idx][.Member[idx]]]" for the sheets of st/m */
static int resolve(const char *st, const char *m, const char *path, Ref *r)
{
    char buf[1024], *seg, *save = NULL;
    int i, depth = 0;
    Sym *list = NULL; int nlist = 0;
    long groupbase = 0;
    memset(r, 0, sizeof *r);
    cpyz(buf, sizeof buf, path);
    for (seg = strtok_r(buf, ".", &save); seg; seg = strtok_r(NULL, ".", &save), depth++) {
        long idx = 0;
        char *br = strchr(seg, '[');
        if (br) { idx = strtol(br + 1, NULL, 10); *br = 0; }
        if (depth == 0) {
            for (i = 0; i < g_nsh; i++)
                if (sheet_visible(&g_sh[i], st, m) && !strcasecmp(g_sh[i].name, seg)) break;
            if (i == g_nsh || br) return -1;
            r->sheet = &g_sh[i];
            list = r->sheet->sym; nlist = r->sheet->nsym;
            continue;
        }
        for (i = 0; i < nlist; i++) if (!strcasecmp(list[i].name, seg)) break;
        if (i == nlist) return -1;
        r->sym = &list[i];
        if (r->sym->kind == KIND_GROUP) {
            groupbase += idx * (sym_words(r->sym) / (r->sym->count > 0 ? r->sym->count : 1));
            list = r->sym->mem; nlist = r->sym->nmem;
        } else {
            r->offset = groupbase + idx * (r->sym->kind == 12 ? 0 : words_of(r->sym->kind));
            list = NULL; nlist = 0;
        }
    }
    if (r->sym && r->sym->kind == KIND_GROUP) r->offset = groupbase;
    return r->sheet ? 0 : -1;
}

/* device address (or symbol) + element offset -> normalised device address */
static int to_device(const char *st, const char *m, const char *name, int elem, int kind, char *out)
{
    char prefix[16];
    long num, woff;
    int bit;
    const char *base = name;
    Ref r;
    woff = (long)elem * (kind == 12 ? 1 : words_of(kind));
    if (resolve(st, m, name, &r) == 0) {
        if (!r.sym || r.sym->kind == KIND_GROUP) return (int)E_NOSYMBOL;
        base = r.sym->dev;
        woff += r.offset;
    }
    if (parse_dev(base, prefix, &num, &bit)) return (int)(strchr(name, '.') ? E_NOSYMBOL : E_DEVICE);
    if (bit >= 0 && kind == 1) {
        long b = bit + elem;
        sprintf(out, "%s%ld.%ld", prefix, num + b / 16, b % 16);
    } else if (bit >= 0) sprintf(out, "%s%ld.%d", prefix, num + woff, bit);
    else sprintf(out, "%s%ld", prefix, num + woff);
    return 0;
}

/* ---------- VARIANT, SAFEARRAY, BSTR as Mono reads them on this platform ---------- */
typedef struct { uint16_t vt, r1, r2, r3; union { int64_t ll; int32_t l; int16_t i; uint8_t b; float f; double d; void *p; } u; void *rec; } VAR;
typedef struct { uint16_t cDims, fFeatures; uint32_t cbElements, cLocks; void *pvData; uint32_t cElements; int32_t lLbound; } SA;
enum { VT_EMPTY = 0, VT_I2 = 2, VT_I4 = 3, VT_R4 = 4, VT_R8 = 5, VT_CY = 6, VT_DATE = 7, VT_BSTR = 8, VT_BOOL = 11, VT_VARIANT = 12,
       VT_DECIMAL = 14, VT_I1 = 16, VT_UI1 = 17, VT_UI2 = 18, VT_UI4 = 19, VT_I8 = 20, VT_UI8 = 21, VT_INT = 22, VT_UINT = 23,
       VT_ARRAY = 0x2000, VT_BYREF = 0x4000 };

/* BSTR: 32-bit byte length, then UTF-16 text; text from UTF-8 (Latin-1 bytes pass as they are) */
static uint16_t *bstr_from(const char *s, size_t n)
{
    uint32_t *blk = malloc(4 + (n + 1) * 2);
    uint16_t *w = (uint16_t *)(blk + 1);
    size_t i = 0, k = 0;
    const unsigned char *u = (const unsigned char *)s;
    while (i < n) {
        unsigned c = u[i];
        if (c >= 0xC0 && c < 0xE0 && i + 1 < n && (u[i + 1] & 0xC0) == 0x80) { c = ((c & 31) << 6) | (u[i + 1] & 63); i += 2; }
        else if (c >= 0xE0 && c < 0xF0 && i + 2 < n && (u[i + 1] & 0xC0) == 0x80 && (u[i + 2] & 0xC0) == 0x80) { c = ((c & 15) << 12) | ((u[i + 1] & 63) << 6) | (u[i + 2] & 63); i += 3; }
        else i++;
        w[k++] = (uint16_t)c;
    }
    w[k] = 0;
    *blk = (uint32_t)(k * 2);
    return w;
}

static char *bstr_to(const uint16_t *w)
{
    size_t n = 0, k = 0;
    char *s;
    if (!w) return strdup("");
    while (w[n]) n++;
    s = malloc(n * 3 + 1);
    for (size_t i = 0; i < n; i++) {
        unsigned c = w[i];
        if (c < 0x80) s[k++] = (char)c;
        else if (c < 0x800) { s[k++] = (char)(0xC0 | (c >> 6)); s[k++] = (char)(0x80 | (c & 63)); }
        else { s[k++] = (char)(0xE0 | (c >> 12)); s[k++] = (char)(0x80 | ((c >> 6) & 63)); s[k++] = (char)(0x80 | (c & 63)); }
    }
    s[k] = 0;
    return s;
}

static int vt_of(int kind)
{
    switch (kind) {
    case 1: case 2: case 13: return VT_I2;
    case 3: case 4: case 5: case 6: return VT_I4;
    case 7: case 8: case 9: case 11: return VT_R8;
    case 10: return VT_R4;
    case 14: return VT_UI1;
    }
    return VT_I4;
}

static SA *sa_new(int vt, int n, int elsize)
{
    unsigned char *blk = calloc(1, 16 + sizeof(SA));
    SA *a = (SA *)(blk + 16);
    *(uint32_t *)(blk + 12) = (uint32_t)vt;   /* FADF_HAVEVARTYPE: type just before the descriptor */
    a->cDims = 1; a->fFeatures = 0x0080; a->cbElements = elsize;
    a->pvData = calloc(n ? n : 1, elsize);
    a->cElements = n; a->lLbound = 0;
    return a;
}

/* ---------- device read / write ---------- */
/* reads count elements of kind at dev into a VARIANT (VT_ARRAY|type, or VT_BSTR for strings) */
static int read_device(const char *st, const char *m, const char *dev, int count, int kind, VAR *v, const unsigned short *snap)
{
    char prefix[16];
    long num, i;
    int bit;
    if (parse_dev(dev, prefix, &num, &bit) || kind < 1 || kind > 14 || count < 1) return (int)E_DEVICE;
#define W(k) (snap ? snap[k] : mem_get(st, m, prefix, num + (k)))
    if (kind == 12) {
        char *s = calloc(1, count + 2);
        for (i = 0; i < count; i++) { unsigned short w = W(i / 2); s[i] = (char)((i & 1) ? (w >> 8) : (w & 255)); }
        v->vt = VT_BSTR; v->u.p = bstr_from(s, strlen(s));
        free(s);
        return 0;
    }
    {
        int vt = vt_of(kind), es = vt == VT_I2 ? 2 : vt == VT_I4 || vt == VT_R4 ? 4 : vt == VT_UI1 ? 1 : 8;
        SA *a = sa_new(vt, count, es);
        for (i = 0; i < count; i++) {
            long wi = i * words_of(kind);
            unsigned long u = 0;
            int k;
            if (kind == 1) {
                if (bit >= 0) { long b = bit + i; u = (W(b / 16) >> (b % 16)) & 1; }
                else u = W(i) & 1;
            } else for (k = words_of(kind) - 1; k >= 0 && kind != 11; k--) u = (u << 16) | W(wi + k);
            switch (kind) {
            case 1: case 2: ((int16_t *)a->pvData)[i] = (int16_t)u; break;
            case 13: ((int16_t *)a->pvData)[i] = (int8_t)(u & 255); break;
            case 14: ((uint8_t *)a->pvData)[i] = (uint8_t)u; break;
            case 3: case 4: ((int32_t *)a->pvData)[i] = (int32_t)(u & 0xFFFF); break;
            case 5: ((int32_t *)a->pvData)[i] = (int32_t)bcd_to(u & 0xFFFF); break;
            case 6: ((int32_t *)a->pvData)[i] = (int32_t)(uint32_t)u; break;
            case 7: case 8: ((double *)a->pvData)[i] = (double)(uint32_t)u; break;
            case 9: ((double *)a->pvData)[i] = (double)bcd_to(u & 0xFFFFFFFF); break;
            case 10: { uint32_t x = (uint32_t)u; float f; memcpy(&f, &x, 4); ((float *)a->pvData)[i] = f; break; }
            case 11: { uint64_t x = 0; double d; for (k = 3; k >= 0; k--) x = (x << 16) | W(wi + k); memcpy(&d, &x, 8); ((double *)a->pvData)[i] = d; break; }
            }
        }
        v->vt = VT_ARRAY | vt; v->u.p = a;
    }
#undef W
    return 0;
}

static double var_num(const VAR *v, char **str)
{
    int vt = v->vt & ~VT_BYREF;
    const void *p = (v->vt & VT_BYREF) ? v->u.p : &v->u;
    *str = NULL;
    switch (vt) {
    case VT_I2: return *(const int16_t *)p;
    case VT_I4: case VT_INT: return *(const int32_t *)p;
    case VT_UI4: case VT_UINT: return *(const uint32_t *)p;
    case VT_R4: return *(const float *)p;
    case VT_R8: case VT_DATE: return *(const double *)p;
    case VT_BOOL: return *(const int16_t *)p ? 1 : 0;
    case VT_I1: return *(const int8_t *)p;
    case VT_UI1: return *(const uint8_t *)p;
    case VT_UI2: return *(const uint16_t *)p;
    case VT_I8: return (double)*(const int64_t *)p;
    case VT_UI8: return (double)*(const uint64_t *)p;
    case VT_CY: return *(const int64_t *)p / 10000.0;
    case VT_BSTR: *str = bstr_to(*(uint16_t *const *)p); return atof(*str);
    }
    return 0;
}

static void mem_append(FILE *f, const char *st, const char *m, const char *prefix, long num, unsigned short w)
{
    fprintf(f, "%s.%s %s%ld %u\n", st, m, prefix, num, w);
}

/* writes count elements of kind from the VARIANT to dev and appends them to memory.txt */
static int write_device(const char *st, const char *m, const char *dev, int count, int kind, const VAR *v)
{
    char prefix[16], path[1100], *str = NULL;
    long num, i;
    int bit;
    FILE *f;
    double x;
    if (parse_dev(dev, prefix, &num, &bit) || kind < 1 || kind > 14 || count < 1 || !v) return (int)E_DEVICE;
    wpath(path, sizeof path, "memory.txt");
    if (!(f = fopen(path, "a"))) return (int)E_LOCALFILE;
    flock(fileno(f), LOCK_EX);
    g_memlocked = 1;
    mem_load();
    g_memlocked = 0;
    x = var_num(v, &str);
    if (kind == 12) {
        const char *s = str ? str : "";
        size_t n = strlen(s);
        for (i = 0; i < (count + 1) / 2; i++) {
            unsigned lo = (size_t)(2 * i) < n ? (unsigned char)s[2 * i] : 0, hi = (size_t)(2 * i + 1) < n && 2 * i + 1 < count ? (unsigned char)s[2 * i + 1] : 0;
            mem_append(f, st, m, prefix, num + i, (unsigned short)(lo | hi << 8));
        }
    } else if (kind == 1) {
        if (bit >= 0) {
            unsigned short w = mem_get(st, m, prefix, num);
            w = x != 0 ? (w | (1u << bit)) : (w & ~(1u << bit));
            mem_append(f, st, m, prefix, num, w);
        } else mem_append(f, st, m, prefix, num, x != 0);
    } else {
        uint64_t u;
        int k;
        if (kind == 10) { float fl = (float)x; uint32_t t; memcpy(&t, &fl, 4); u = t; }
        else if (kind == 11) memcpy(&u, &x, 8);
        else if (kind == 5 || kind == 9) u = to_bcd((long)x);
        else u = (uint64_t)(int64_t)x;
        for (k = 0; k < words_of(kind); k++) mem_append(f, st, m, prefix, num + k, (unsigned short)(u >> (16 * k)));
    }
    fflush(f);
    flock(fileno(f), LOCK_UN);
    fclose(f);
    free(str);
    return 0;
}

/* ---------- handles, queued reads, caches ---------- */
typedef struct { char st[66], m[66], dev[258]; int kind, count, cached, status; VAR *buf; SA *last; } QEntry;
typedef struct { int used, queuing; QEntry *q; int nq; } Handle;
#define MAXH 64
static Handle g_h[MAXH];

typedef struct { char st[66], m[66], dev[258]; int kind, count, valid; unsigned short *snap; long nw; } CRec;
typedef struct { int used, running, cycle; char name[256]; CRec *rec; int nrec; pthread_t th; } Cache;
#define MAXC 16
static Cache g_c[MAXC];

API int CreateProServerHandle(void)
{
    int i;
    pthread_mutex_lock(&g_mx);
    for (i = 1; i < MAXH; i++) if (!g_h[i].used) { memset(&g_h[i], 0, sizeof(Handle)); g_h[i].used = 1; break; }
    pthread_mutex_unlock(&g_mx);
    return i < MAXH ? i : 0;
}

API int DeleteProServerHandle(int h)
{
    if (h <= 0 || h >= MAXH || !g_h[h].used) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    free(g_h[h].q);
    memset(&g_h[h], 0, sizeof(Handle));
    pthread_mutex_unlock(&g_mx);
    return 0;
}

static Handle *handle(int h) { return (h > 0 && h < MAXH && g_h[h].used) ? &g_h[h] : NULL; }

API int BeginQueuingReadM(int h)
{
    Handle *x = handle(h);
    if (!x) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    free(x->q); x->q = NULL; x->nq = 0; x->queuing = 1;
    pthread_mutex_unlock(&g_mx);
    return 0;
}

/* reads register a VARIANT buffer in the handle's queue (after BeginQueuingReadM); the runtime
 * keeps the pointer and ExecuteQueuingAccessM fills it. Without a queue the read is done at once. */
static int read_variant(int h, const void *node, const void *dev, void *pv, short count, short kind, int cached)
{
    Handle *x = handle(h);
    char m[66] = "", d[300];
    Station *s;
    int rc;
    if (!x) return (int)E_HANDLE;
    if (!pv) return (int)E_PARAM;
    pthread_mutex_lock(&g_mx);
    rc = reach(IN(node), &s);
    if (rc == 0) { split_node(IN(node), m); rc = to_device(s->name, m, IN(dev), 0, kind, d); }
    if (x->queuing) {
        QEntry *e;
        x->q = realloc(x->q, sizeof(QEntry) * (x->nq + 1));
        e = &x->q[x->nq++];
        memset(e, 0, sizeof *e);
        if (s) { cpyz(e->st, sizeof e->st, s->name); cpyz(e->m, sizeof e->m, m); }
        cpyz(e->dev, sizeof e->dev, rc == 0 ? d : IN(dev));
        e->kind = kind; e->count = count; e->cached = cached; e->buf = pv; e->status = rc;
        rc = 0;
    } else if (rc == 0) {
        mem_load();
        rc = read_device(s->name, m, d, count, kind, (VAR *)pv, NULL);
    }
    pthread_mutex_unlock(&g_mx);
    return rc;
}

API int ReadDeviceVariantM(int h, const void *node, const void *dev, void *pv, short count, short kind)
{ return read_variant(h, node, dev, pv, count, kind, 1); }
API int ReadDeviceVariantDM(int h, const void *node, const void *dev, void *pv, short count, short kind)
{ return read_variant(h, node, dev, pv, count, kind, 0); }

/* the snapshot a running cache holds for st/dev, if any; call with g_mx held */
static const unsigned short *cache_snap(const char *st, const char *m, const char *dev, long need)
{
    int i, j;
    for (i = 0; i < MAXC; i++) {
        if (!g_c[i].used || !g_c[i].running) continue;
        for (j = 0; j < g_c[i].nrec; j++) {
            CRec *r = &g_c[i].rec[j];
            if (r->valid && r->nw >= need && !strcasecmp(r->st, st) && !strcasecmp(r->dev, dev) && (!r->m[0] || !strcasecmp(r->m, m)))
                return r->snap;
        }
    }
    return NULL;
}

API int ExecuteQueuingAccessM(int h)
{
    Handle *x = handle(h);
    int i, first = 0;
    if (!x) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    load_project();
    mem_load();
    for (i = 0; i < x->nq; i++) {
        QEntry *e = &x->q[i];
        Station *s = find_station(e->st);
        char prefix[16]; long num; int bit;
        if (!s || s->offline) e->status = (int)E_NORESP;
        else if (parse_dev(e->dev, prefix, &num, &bit)) e->status = (int)E_DEVICE;
        else {
            long need = e->kind == 12 ? (e->count + 1) / 2 : (long)e->count * words_of(e->kind);
            const unsigned short *snap = e->cached && bit < 0 ? cache_snap(e->st, e->m, e->dev, need) : NULL;
            VAR v;
            memset(&v, 0, sizeof v);
            e->status = read_device(e->st, e->m, e->dev, e->count, e->kind, &v, snap);
            if (e->status == 0) {
                if (e->last) { free(e->last->pvData); free((char *)e->last - 16); e->last = NULL; }
                memcpy(e->buf, &v, sizeof v);
                if (v.vt & VT_ARRAY) e->last = v.u.p;
            }
        }
        if (e->status && !first) first = e->status;
    }
    pthread_mutex_unlock(&g_mx);
    return first;
}

API int IsQueuingAccessSucceededM(int h, int index)
{
    Handle *x = handle(h);
    if (!x) return (int)E_HANDLE;
    if (index < 0 || index >= x->nq) return (int)E_PARAM;
    return x->q[index].status;
}

API int WriteDeviceVariantDM(int h, const void *node, const void *dev, void *pv, short count, short kind)
{
    char m[66], d[300];
    Station *s;
    int rc;
    if (!handle(h)) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    rc = reach(IN(node), &s);
    if (rc == 0) { split_node(IN(node), m); rc = to_device(s->name, m, IN(dev), 0, kind, d); }
    if (rc == 0) rc = write_device(s->name, m, d, count, kind, (const VAR *)pv);
    pthread_mutex_unlock(&g_mx);
    return rc;
}

static Cache *find_cache(const char *name)
{
    int i;
    for (i = 0; i < MAXC; i++) if (g_c[i].used && !strcasecmp(g_c[i].name, name)) return &g_c[i];
    return NULL;
}

static void *cache_poll(void *arg)
{
    Cache *c = arg;
    while (1) {
        int j;
        long k;
        pthread_mutex_lock(&g_mx);
        if (!c->running) { pthread_mutex_unlock(&g_mx); break; }
        load_project();
        mem_load();
        for (j = 0; j < c->nrec; j++) {
            CRec *r = &c->rec[j];
            char prefix[16]; long num; int bit;
            Station *s = find_station(r->st);
            if (!s || s->offline || parse_dev(r->dev, prefix, &num, &bit)) { r->valid = 0; continue; }
            char pm[66];
            split_node(r->st, pm);   /* a record entered by station alone polls the station's first machine */
            for (k = 0; k < r->nw; k++) r->snap[k] = mem_get(r->st, r->m[0] ? r->m : pm, prefix, num + k);
            r->valid = 1;
        }
        pthread_mutex_unlock(&g_mx);
        usleep((useconds_t)(c->cycle > 0 ? c->cycle : 1000) * 1000);
    }
    return NULL;
}

API int PS_CreateCacheM(int h, const void *name, int polling)
{
    int i;
    if (!handle(h)) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    if (find_cache(IN(name))) { pthread_mutex_unlock(&g_mx); return (int)E_CACHE; }
    for (i = 0; i < MAXC && g_c[i].used; i++);
    if (i < MAXC) {
        memset(&g_c[i], 0, sizeof(Cache));
        g_c[i].used = 1; g_c[i].cycle = polling;
        cpyz(g_c[i].name, sizeof g_c[i].name, IN(name));
    }
    pthread_mutex_unlock(&g_mx);
    return i < MAXC ? 0 : (int)E_CACHE;
}

API int PS_EntryCacheRecordM(int h, const void *name, const void *node, const void *dev, short kind, short count)
{
    Cache *c;
    Station *s;
    char m[66], d[300];
    int rc;
    if (!handle(h)) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    c = find_cache(IN(name));
    rc = c ? 0 : (int)E_CACHE;
    load_project();
    if (rc == 0 && !(s = split_node(IN(node), m))) rc = (int)E_NONODE;
    if (rc == 0) rc = to_device(s->name, m, IN(dev), 0, kind, d);
    if (rc == 0) {
        CRec *r;
        c->rec = realloc(c->rec, sizeof(CRec) * (c->nrec + 1));
        r = &c->rec[c->nrec++];
        memset(r, 0, sizeof *r);
        cpyz(r->st, sizeof r->st, s->name);
        if (strchr(IN(node), '.')) cpyz(r->m, sizeof r->m, m);
        cpyz(r->dev, sizeof r->dev, d);
        r->kind = kind; r->count = count;
        r->nw = kind == 12 ? (count + 1) / 2 : (long)(count > 0 ? count : 1) * words_of(kind);
        r->snap = calloc(r->nw, 2);
    }
    pthread_mutex_unlock(&g_mx);
    return rc;
}

API int PS_StartCacheM(int h, const void *name)
{
    Cache *c;
    int rc = 0;
    if (!handle(h)) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    c = find_cache(IN(name));
    if (!c) rc = (int)E_CACHE;
    else if (!c->running) {
        c->running = 1;
        if (pthread_create(&c->th, NULL, cache_poll, c)) { c->running = 0; rc = (int)E_CACHE; }
    }
    pthread_mutex_unlock(&g_mx);
    if (rc == 0) usleep(20000);   /* let the first poll run */
    return rc;
}

API int PS_StopCacheM(int h, const void *name)
{
    Cache *c;
    int was;
    if (!handle(h)) return (int)E_HANDLE;
    pthread_mutex_lock(&g_mx);
    c = find_cache(IN(name));
    was = c && c->running;
    if (c) c->running = 0;
    pthread_mutex_unlock(&g_mx);
    if (!c) return (int)E_CACHE;
    if (was) pthread_join(c->th, NULL);
    return 0;
}

API int PS_DestroyCacheM(int h, const void *name)
{
    Cache *c;
    int j;
    PS_StopCacheM(h, name);
    pthread_mutex_lock(&g_mx);
    c = find_cache(IN(name));
    if (c) {
        for (j = 0; j < c->nrec; j++) free(c->rec[j].snap);
        free(c->rec);
        memset(c, 0, sizeof(Cache));
    }
    pthread_mutex_unlock(&g_mx);
    return c ? 0 : (int)E_CACHE;
}

/* ---------- station property ---------- */
API int GetNodePropertyM(int h, const void *node, int timeLimit, void *gpType, void *sysVer, void *comVer, void *ecomVer)
{
    Station *s;
    int rc;
    (void)h; (void)timeLimit;
    pthread_mutex_lock(&g_mx);
    rc = reach(IN(node), &s);
    if (rc == 0) {
        OUT(gpType, type_name(s->type));
        OUT(sysVer, s->sysver);
        OUT(comVer, s->sysver);
        OUT(ecomVer, s->sysver);
    }
    pthread_mutex_unlock(&g_mx);
    return rc;
}

/* ---------- CF card: <world>/cf/<Station>/ ---------- */
/* finds rel (folders separated by \ or /) under base, matching names without regard to case */
static int ci_path(const char *base, const char *rel, char *out, size_t n, int create)
{
    char buf[1024], *seg, *save = NULL;
    snprintf(out, n, "%s", base);
    cpyz(buf, sizeof buf, rel);
    for (char *p = buf; *p; p++) if (*p == '\\') *p = '/';
    for (seg = strtok_r(buf, "/", &save); seg; seg = strtok_r(NULL, "/", &save)) {
        DIR *d = opendir(out);
        struct dirent *e;
        char found[256] = "";
        if (!strcmp(seg, ".")) { if (d) closedir(d); continue; }
        if (d) {
            while ((e = readdir(d))) if (!strcasecmp(e->d_name, seg)) { cpyz(found, sizeof found, e->d_name); break; }
            closedir(d);
        }
        if (!found[0]) {
            if (!create) return -1;
            cpyz(found, sizeof found, seg);
            if (save && *save) { char t[1400]; snprintf(t, sizeof t, "%s/%s", out, found); mkdir(t, 0777); }
        }
        {
            size_t l = strlen(out);
            snprintf(out + l, n - l, "/%s", found);
        }
    }
    return 0;
}

static int card_root(const char *node, char *root, size_t n, Station **ps)
{
    Station *s;
    int rc = reach(node, &s);
    char cf[1100];
    struct stat st;
    if (ps) *ps = s;
    if (rc) return rc;
    wpath(cf, sizeof cf, "cf");
    if (ci_path(cf, s->name, root, n, 0) || stat(root, &st) || !S_ISDIR(st.st_mode)) return (int)E_NOCARD;
    return 0;
}

API int EasyIsCFCardM(int h, const void *node)
{
    char root[1400];
    int rc;
    (void)h;
    pthread_mutex_lock(&g_mx);
    rc = card_root(IN(node), root, sizeof root, NULL);
    pthread_mutex_unlock(&g_mx);
    return rc;
}

static void fat_stamp(time_t t, char *out)
{
    struct tm tm;
    unsigned ft, fd;
    localtime_r(&t, &tm);
    if (tm.tm_year < 80) { tm.tm_year = 80; tm.tm_mon = 0; tm.tm_mday = 1; tm.tm_hour = tm.tm_min = tm.tm_sec = 0; }
    ft = (unsigned)(tm.tm_hour << 11 | tm.tm_min << 5 | tm.tm_sec / 2);
    fd = (unsigned)((tm.tm_year - 80) << 9 | (tm.tm_mon + 1) << 5 | tm.tm_mday);
    sprintf(out, "%04X%04X", ft & 0xFFFF, fd & 0xFFFF);
}

static int cmpstr(const void *a, const void *b) { return strcmp(*(char *const *)a, *(char *const *)b); }

/* writes one record per file of dir (and, when deep, of its sub-folders) */
static int list_dir(FILE *out, const char *path, const char *relname, int deep, int *count)
{
    DIR *d = opendir(path);
    struct dirent *e;
    char **names = NULL;
    int n = 0, i;
    if (!d) return -1;
    while ((e = readdir(d))) {
        if (e->d_name[0] == '.') continue;
        names = realloc(names, sizeof(char *) * (n + 1));
        names[n++] = strdup(e->d_name);
    }
    closedir(d);
    qsort(names, n, sizeof(char *), cmpstr);
    for (i = 0; i < n; i++) {
        char full[2048];
        struct stat st;
        snprintf(full, sizeof full, "%s/%s", path, names[i]);
        if (stat(full, &st) == 0 && S_ISDIR(st.st_mode)) {
            if (deep) {
                char rel[600];
                snprintf(rel, sizeof rel, "%s\\%s", relname, names[i]);
                list_dir(out, full, rel, deep, count);
            }
        } else if (stat(full, &st) == 0) {
            unsigned char rec[292];
            char *dot = strrchr(names[i], '.');
            size_t bl = dot ? (size_t)(dot - names[i]) : strlen(names[i]);
            int32_t size = (int32_t)st.st_size;
            char stamp[16];
            memset(rec, 0, sizeof rec);
            memcpy(rec, names[i], bl > 8 ? 8 : bl);
            if (dot) memcpy(rec + 9, dot + 1, strlen(dot + 1) > 3 ? 3 : strlen(dot + 1));
            memcpy(rec + 16, &size, 4);
            fat_stamp(st.st_mtime, stamp);
            memcpy(rec + 20, stamp, 8);
            if (deep) memcpy(rec + 29, relname, strlen(relname) > 260 ? 260 : strlen(relname));
            fwrite(rec, 1, deep ? 292 : 32, out);
            (*count)++;
        }
        free(names[i]);
    }
    free(names);
    return 0;
}

/* a local (Windows-style) path with its \ separators as / */
static const char *lp(const char *p, char *buf, size_t n)
{
    cpyz(buf, n, p);
    for (char *q = buf; *q; q++) if (*q == '\\') *q = '/';
    return buf;
}

static int card_list(const void *node, const void *dir, int *count, const void *saveFile, int deep)
{
    char root[1400], path[2100], sb[2100];
    const char *rel = IN(dir);
    FILE *f;
    int rc, n = 0;
    pthread_mutex_lock(&g_mx);
    rc = card_root(IN(node), root, sizeof root, NULL);
    pthread_mutex_unlock(&g_mx);
    if (rc) return rc;
    if (ci_path(root, rel, path, sizeof path, 0)) return (int)E_NOFILE;
    if (!(f = fopen(lp(IN(saveFile), sb, sizeof sb), "wb"))) return (int)E_LOCALFILE;
    {
        char relname[600];
        cpyz(relname, sizeof relname, rel);
        for (char *p = relname; *p; p++) if (*p == '/') *p = '\\';
        while (*relname && relname[strlen(relname) - 1] == '\\') relname[strlen(relname) - 1] = 0;
        list_dir(f, path, relname, deep, &n);
    }
    fclose(f);
    if (count) *count = n;
    return 0;
}

API int EasyGetListInCard(const void *node, const void *dir, int *count, const void *save) { return card_list(node, dir, count, save, 0); }
API int EasyGetListInCfCard(const void *node, const void *dir, int *count, const void *save) { return card_list(node, dir, count, save, 0); }
API int EasyGetListRecursivelyInCard(const void *node, const void *dir, int *count, const void *save) { return card_list(node, dir, count, save, 1); }
API int EasyGetListRecursivelyInCfCard(const void *node, const void *dir, int *count, const void *save) { return card_list(node, dir, count, save, 1); }

static long long copy_file(const char *from, const char *to, int append)
{
    char fb[2100], tb[2100];
    FILE *a = fopen(lp(from, fb, sizeof fb), "rb"), *b;
    char buf[65536];
    size_t n;
    long long total = 0;
    if (!a) return -1;
    if (!(b = fopen(lp(to, tb, sizeof tb), append ? "ab" : "wb"))) { fclose(a); return -2; }
    while ((n = fread(buf, 1, sizeof buf, a)) > 0) { fwrite(buf, 1, n, b); total += (long long)n; }
    fclose(a);
    if (fclose(b)) return -2;
    return total;
}

API int EasyFileReadInCfCard(const void *node, const void *folder, const void *file, const void *dest, int *size)
{
    char root[1400], path[2100], rel[1200];
    long long n;
    int rc;
    pthread_mutex_lock(&g_mx);
    rc = card_root(IN(node), root, sizeof root, NULL);
    pthread_mutex_unlock(&g_mx);
    if (rc) return rc;
    snprintf(rel, sizeof rel, "%s/%s", IN(folder), IN(file));
    if (ci_path(root, rel, path, sizeof path, 0)) return (int)E_NOFILE;
    n = copy_file(path, IN(dest), 0);
    if (n == -1) return (int)E_NOFILE;
    if (n < 0) return (int)E_LOCALFILE;
    if (size) *size = (int)n;
    return 0;
}

static long long du(const char *path)
{
    DIR *d = opendir(path);
    struct dirent *e;
    long long t = 0;
    if (!d) return 0;
    while ((e = readdir(d))) {
        char full[2048];
        struct stat st;
        if (!strcmp(e->d_name, ".") || !strcmp(e->d_name, "..")) continue;
        snprintf(full, sizeof full, "%s/%s", path, e->d_name);
        if (stat(full, &st)) continue;
        t += S_ISDIR(st.st_mode) ? du(full) : (long long)st.st_size;
    }
    closedir(d);
    return t;
}

static long long card_free(const char *root, Station *s)
{
    long long f = s->cfsize - du(root);
    return f < 0 ? 0 : f;
}

API int EasyGetCfFreeSpaceM(int h, const void *node, int *freeBytes)
{
    char root[1400];
    Station *s;
    int rc;
    long long f;
    (void)h;
    pthread_mutex_lock(&g_mx);
    rc = card_root(IN(node), root, sizeof root, &s);
    if (rc == 0) {
        f = card_free(root, s);
        if (f > 0xFFFFFFFFLL) f = 0xFFFFFFFFLL;
        if (freeBytes) *freeBytes = (int)(uint32_t)f;
    }
    pthread_mutex_unlock(&g_mx);
    return rc;
}

API int EasyFileWriteInCfCard(const void *node, const void *src, const void *folder, const void *file)
{
    char root[1400], path[2100], rel[1200];
    struct stat st;
    Station *s;
    int rc;
    pthread_mutex_lock(&g_mx);
    rc = card_root(IN(node), root, sizeof root, &s);
    if (rc == 0) {
        if (stat(IN(src), &st)) rc = (int)E_LOCALFILE;
        else {
            snprintf(rel, sizeof rel, "%s/%s", IN(folder), IN(file));
            if (ci_path(root, rel, path, sizeof path, 1)) rc = (int)E_NOFILE;
            else {
                struct stat old;
                long long have = card_free(root, s) + (stat(path, &old) == 0 ? (long long)old.st_size : 0);
                if ((long long)st.st_size > have) rc = (int)E_CARDFULL;
                else if (copy_file(IN(src), path, 0) < 0) rc = (int)E_LOCALFILE;
            }
        }
    }
    pthread_mutex_unlock(&g_mx);
    return rc;
}

API int EasyFileDeleteInCfCard(const void *node, const void *folder, const void *file)
{
    char root[1400], path[2100], rel[1200];
    int rc;
    pthread_mutex_lock(&g_mx);
    rc = card_root(IN(node), root, sizeof root, NULL);
    pthread_mutex_unlock(&g_mx);
    if (rc) return rc;
    snprintf(rel, sizeof rel, "%s/%s", IN(folder), IN(file));
    if (ci_path(root, rel, path, sizeof path, 0) || unlink(path)) return (int)E_NOFILE;
    return 0;
}

API int EasyGetCfDivFileCount(const void *node, short *count)
{
    Station *s;
    int rc;
    pthread_mutex_lock(&g_mx);
    rc = reach(IN(node), &s);
    if (rc == 0 && s->type == 2) rc = (int)E_NOTSUPP;
    if (rc == 0 && count) *count = (short)s->cfdiv;
    pthread_mutex_unlock(&g_mx);
    return rc;
}

API int EasyGetCsvDateFormatA(const void *node, const void *fileType, short *fmt)
{
    Station *s;
    int rc;
    (void)fileType;
    pthread_mutex_lock(&g_mx);
    rc = reach(IN(node), &s);
    if (rc == 0 && fmt) *fmt = (short)s->csvdate;
    pthread_mutex_unlock(&g_mx);
    return rc;
}

/* ---------- SRAM backup data: <world>/sram/<Station>/<name>.csv ---------- */
API int EasyBackupDataReadExM(int h, const void *saveFile, const void *node, int type, int mode, int number, int stringTable)
{
    char dir[1100], path[1400], name[64];
    Station *s;
    int rc, kind = type & 0x7FFF;
    long long n;
    (void)h; (void)stringTable;
    pthread_mutex_lock(&g_mx);
    rc = reach(IN(node), &s);
    if (rc == 0) {
        if (kind == 2) strcpy(name, "sampling");
        else if (kind >= 5 && kind <= 12) sprintf(name, "alarm%d", kind - 4);
        else sprintf(name, "type%d", kind);
        if ((type & 0x8000) || number) sprintf(name + strlen(name), "_%d", number);
        strcat(name, ".csv");
        snprintf(dir, sizeof dir, "%s/sram/%s", world(), s->name);
        if (ci_path(dir, name, path, sizeof path, 0)) rc = (int)E_NODATA;
    }
    pthread_mutex_unlock(&g_mx);
    if (rc) return rc;
    n = copy_file(path, IN(saveFile), mode != 0);
    return n == -1 ? (int)E_NODATA : n < 0 ? (int)E_LOCALFILE : 0;
}

/* ---------- symbol sheets ---------- */
#define SYMINFO 336
static char *g_cmt[4096]; static int g_ncmt;   /* comment texts handed out as 32-bit handles */

static int comment_handle(const char *s)
{
    int i = g_ncmt % 4096;
    free(g_cmt[i]);
    g_cmt[i] = strdup(s);
    g_ncmt++;
    return i + 1;
}

static void put_syminfo(unsigned char *rec, const char *name, const char *dev, int kind, int count, long size)
{
    uint16_t k = (uint16_t)kind; int16_t c = (int16_t)count; int32_t sz = (int32_t)size;
    memset(rec, 0, SYMINFO);
    memcpy(rec, &k, 2); memcpy(rec + 2, &c, 2); memcpy(rec + 4, &sz, 4);
    strncpy((char *)rec + 8, name, 64);
    strncpy((char *)rec + 76, dev, 256);
}

/* entry 0 = the sheet or symbol named by path, then its members; returns count or <0 */
static int sym_infos(const char *node, const char *path, int max, char *sheet, unsigned char *out, int *cmts)
{
    char m[66], dev[300];
    Station *s;
    Ref r;
    int n = 0, i, nchild;
    Sym *child;
    long goff;
    load_project();
    s = split_node(node, m);
    if (!s) return (int)E_NONODE;
    if (resolve(s->name, m, path, &r)) return (int)E_NOSYMBOL;
    if (sheet) cpyz(sheet, 66, r.sheet->name);
    if (!r.sym) {
        long size = 0;
        for (i = 0; i < r.sheet->nsym; i++) size += sym_bytes(&r.sheet->sym[i]);
        if (out && max > 0) put_syminfo(out, r.sheet->name, "", KIND_GROUP, r.sheet->nsym, size);
        if (cmts && max > 0) cmts[0] = comment_handle("");
        child = r.sheet->sym; nchild = r.sheet->nsym; goff = 0;
    } else {
        if (r.sym->kind == KIND_GROUP || to_device(s->name, m, path, 0, r.sym->kind, dev)) cpyz(dev, sizeof dev, r.sym->dev);
        if (out && max > 0) put_syminfo(out, r.sym->name, dev, r.sym->kind, r.sym->count, sym_bytes(r.sym));
        if (cmts && max > 0) cmts[0] = comment_handle(r.sym->comment);
        child = r.sym->mem; nchild = r.sym->nmem; goff = r.sym->kind == KIND_GROUP ? r.offset : 0;
    }
    n = 1;
    for (i = 0; i < nchild && n < max; i++, n++) {
        Sym *c = &child[i];
        char prefix[16]; long num; int bit;
        cpyz(dev, sizeof dev, c->dev);
        if (goff && !parse_dev(c->dev, prefix, &num, &bit)) {
            if (bit >= 0) sprintf(dev, "%s%ld.%d", prefix, num + goff, bit); else sprintf(dev, "%s%ld", prefix, num + goff);
        }
        if (out) put_syminfo(out + (size_t)n * SYMINFO, c->name, dev, c->kind, c->count, sym_bytes(c));
        if (cmts) cmts[n] = comment_handle(c->comment);
    }
    return n;
}

API int GetCountOfSymbolMember(const void *node, const void *path, int *count)
{
    int n;
    pthread_mutex_lock(&g_mx);
    n = sym_infos(IN(node), IN(path), 1 << 30, NULL, NULL, NULL);
    pthread_mutex_unlock(&g_mx);
    if (n < 0) return n;
    if (count) *count = n - 1;
    return 0;
}

API int GetSymbolInformation(const void *node, const void *path, int max, void *sheetOut, void *infos, int *got)
{
    char sheet[66] = "";
    int n;
    pthread_mutex_lock(&g_mx);
    n = sym_infos(IN(node), IN(path), max, sheet, infos, NULL);
    pthread_mutex_unlock(&g_mx);
    if (n < 0) return n;
    OUT(sheetOut, sheet);
    if (got) *got = n;
    return 0;
}

API int NPX_GetSymbolInformationWithComment(const void *node, const void *path, int max, void *sheetOut, void *infos, int *got, int *comments)
{
    char sheet[66] = "";
    int n;
    pthread_mutex_lock(&g_mx);
    n = sym_infos(IN(node), IN(path), max, sheet, infos, comments);
    pthread_mutex_unlock(&g_mx);
    if (n < 0) return n;
    OUT(sheetOut, sheet);
    if (got) *got = n;
    return 0;
}

/* a comment handle from NPX_GetSymbolInformationWithComment -> VT_BSTR */
API int LPCSTRToVariantString(int handle, void *pv)
{
    VAR *v = pv;
    const char *s;
    if (!v || handle < 1 || handle > 4096 || handle > g_ncmt) return (int)E_PARAM;
    pthread_mutex_lock(&g_mx);
    s = g_cmt[handle - 1] ? g_cmt[handle - 1] : "";
    v->vt = VT_BSTR; v->r1 = v->r2 = v->r3 = 0;
    v->u.p = bstr_from(s, strlen(s));
    pthread_mutex_unlock(&g_mx);
    return 0;
}

/* symbol (or device address) [+ element offset] -> device address */
API int ChgSymbolToDevName(const void *node, const void *sym, void *out, short offset, short kind)
{
    char m[66], dev[300];
    Station *s;
    int rc;
    pthread_mutex_lock(&g_mx);
    load_project();
    s = split_node(IN(node), m);
    rc = s ? to_device(s->name, m, IN(sym), offset, kind, dev) : (int)E_NONODE;
    pthread_mutex_unlock(&g_mx);
    if (rc == 0) OUT(out, dev);
    return rc;
}

/* the runtime's device dialog, as a plain stand-in: the entry comes back unchanged */
API int EasyShowCalcDialog(const void *node, const void *machine, const void *initDev, int mode, short kind, int canGroup,
                           int symMode, int hwnd, void *outDev, unsigned char *lastTab, void *state)
{
    (void)node; (void)machine; (void)mode; (void)kind; (void)canGroup; (void)symMode; (void)hwnd; (void)state;
    OUT(outDev, IN(initDev));
    if (lastTab) *lastTab = 0;
    return 0;
}

/* ---------- NPX project ---------- */
static int sheet_list(const char *node, const char *machine, int type, Sheet **out, int max)
{
    int i, n = 0;
    Station *s;
    char m[66];
    load_project();
    s = split_node(node, m);
    if (!s) return (int)E_NONODE;
    if (machine && *machine) cpyz(m, sizeof m, machine);
    if (!find_machine(s->name, m)) return (int)E_NOMACHINE;
    for (i = 0; i < g_nsh; i++) {
        Sheet *h = &g_sh[i];
        if (!sheet_visible(h, s->name, m)) continue;
        if ((type == 1 && h->global) || (type == 2 && !h->global)) continue;
        if (n < max && out) out[n] = h;
        n++;
    }
    return n;
}

API int NPX_GetCountOfSymbolSheet(const void *node, const void *machine, int type, int *count)
{
    int n;
    pthread_mutex_lock(&g_mx);
    n = sheet_list(IN(node), IN(machine), type, NULL, 0);
    pthread_mutex_unlock(&g_mx);
    if (n < 0) return n;
    if (count) *count = n;
    return 0;
}

API int NPX_GetSymbolSheetInfo(const void *node, const void *machine, int type, int index, int max, void *infos, int *got)
{
    Sheet *list[MAXN];
    int n, i, k = 0;
    unsigned char *o = infos;
    pthread_mutex_lock(&g_mx);
    n = sheet_list(IN(node), IN(machine), type, list, MAXN);
    if (n >= 0)
        for (i = index; i < n && k < max; i++, k++) {
            memset(o + k * 67, 0, 67);
            strncpy((char *)o + k * 67, list[i]->name, 64);
            o[k * 67 + 66] = (unsigned char)list[i]->global;
        }
    pthread_mutex_unlock(&g_mx);
    if (n < 0) return n;
    if (got) *got = k;
    return 0;
}

static int machine_count(const char *st)
{
    int i, n = 0;
    for (i = 0; i < g_nmc; i++) if (!strcasecmp(g_mc[i].station, st)) n++;
    return n;
}

/* 80-byte record: IP, local number, type, name[66], machine count at 76 (also at 72) */
static void put_node(unsigned char *o, Station *s)
{
    int16_t ln = (int16_t)s->local;
    int32_t mc = machine_count(s->name);
    memset(o, 0, 80);
    memcpy(o, s->ip, 4);
    memcpy(o + 4, &ln, 2);
    o[6] = (unsigned char)s->type;
    strncpy((char *)o + 7, s->name, 64);
    memcpy(o + 72, &mc, 4);
    memcpy(o + 76, &mc, 4);
}

API int NPX_GetNodeInfoFromIndex(int index, int max, void *infos, int *got)
{
    int i, k = 0;
    pthread_mutex_lock(&g_mx);
    load_project();
    for (i = index; i < g_nst && k < max; i++, k++) put_node((unsigned char *)infos + k * 80, &g_st[i]);
    pthread_mutex_unlock(&g_mx);
    if (got) *got = k;
    return index < 0 ? (int)E_PARAM : 0;
}

API int NPX_GetNodeInfoFromNodeName(const void *node, void *info)
{
    Station *s;
    pthread_mutex_lock(&g_mx);
    load_project();
    s = find_station(IN(node));
    if (s && info) put_node(info, s);
    pthread_mutex_unlock(&g_mx);
    return s ? 0 : (int)E_NONODE;
}

static void put_machine(unsigned char *o, Machine *m)
{
    const char *slash = strrchr(m->driver, '/');
    memset(o, 0, 132);
    strncpy((char *)o, m->name, 64);
    strncpy((char *)o + 66, slash ? slash + 1 : m->driver, 64);
}

API int NPX_GetMachineInfoFromIndex(const void *node, int index, int max, void *infos, int *got)
{
    int i, k = 0, j = 0;
    Station *s;
    pthread_mutex_lock(&g_mx);
    load_project();
    s = find_station(IN(node));
    if (s)
        for (i = 0; i < g_nmc && k < max; i++)
            if (!strcasecmp(g_mc[i].station, s->name) && j++ >= index) put_machine((unsigned char *)infos + 132 * k++, &g_mc[i]);
    pthread_mutex_unlock(&g_mx);
    if (!s) return (int)E_NONODE;
    if (got) *got = k;
    return 0;
}

API int NPX_GetMachineInfoFromMachineName(const void *node, const void *machine, void *info)
{
    Machine *m;
    pthread_mutex_lock(&g_mx);
    load_project();
    m = find_machine(IN(node), IN(machine));
    if (m && info) put_machine(info, m);
    pthread_mutex_unlock(&g_mx);
    return m ? 0 : find_station(IN(node)) ? (int)E_NOMACHINE : (int)E_NONODE;
}

API int NPX_GetProtoclDriverInfo(const void *node, const void *machine, void *info)
{
    Machine *m;
    pthread_mutex_lock(&g_mx);
    load_project();
    m = find_machine(IN(node), IN(machine));
    if (m && info) { memset(info, 0, 514); strncpy(info, m->driver, 512); }
    pthread_mutex_unlock(&g_mx);
    return m ? 0 : find_station(IN(node)) ? (int)E_NOMACHINE : (int)E_NONODE;
}

/* 1056 bytes: file path[522], title[512], major, minor, provisional, time, build, nodes, constants */
API int NPX_GetNPXInfo(void *info)
{
    unsigned char *o = info;
    char path[1100];
    int32_t v;
    if (!o) return (int)E_PARAM;
    pthread_mutex_lock(&g_mx);
    load_project();
    wpath(path, sizeof path, "project.txt");
    memset(o, 0, 1056);
    strncpy((char *)o, path, 520);
    strncpy((char *)o + 522, g_title, 510);
    o[1034] = 1; o[1035] = 0; o[1036] = 0;
    v = (int32_t)(g_mtime < 0 ? 0 : g_mtime); memcpy(o + 1040, &v, 4);
    v = 1; memcpy(o + 1044, &v, 4);
    v = g_nst; memcpy(o + 1048, &v, 4);
    v = 0; memcpy(o + 1052, &v, 4);
    pthread_mutex_unlock(&g_mx);
    return g_mtime < 0 ? (int)E_NOFILE : 0;
}
