/*
 * Stand-in for the Windows DLLs user32, kernel32 and shell32, which this machine lacks.
 * Mono maps the programs' Declare calls here through <dllmap> in each exe's App.config.
 * Work that this machine can do is done for real: the private-profile (INI) functions read
 * and write the Shift-JIS file as Windows does, Sleep and GetTickCount use the system clock,
 * atoms and waitable timers are kept in this process. Window look-ups, messages and the like
 * answer as a desktop on which no such window exists.
 * Strings arrive from Mono as UTF-8; the INI files on disk are Shift-JIS (code page 932).
 */
#include <ctype.h>
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>

/* ---- kernel32: time ---- */
void Sleep(int ms) { usleep((useconds_t)ms * 1000); }

int GetTickCount(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (int)(ts.tv_sec * 1000 + ts.tv_nsec / 1000000);
}

/* ---- kernel32: private-profile (INI) files ---- */
static char *convert(const char *from, const char *to, const char *src, size_t len)
{
    iconv_t cd = iconv_open(to, from);
    size_t outsize = len * 4 + 1, inleft = len, outleft = outsize - 1;
    char *out = malloc(outsize), *in = (char *)src, *op = out;
    if (cd == (iconv_t)-1 || iconv(cd, &in, &inleft, &op, &outleft) == (size_t)-1) {
        memcpy(out, src, len); /* not convertible: keep the bytes as they are */
        op = out + len;
    }
    if (cd != (iconv_t)-1) iconv_close(cd);
    *op = 0;
    return out;
}

static char *unix_path(const char *name)
{
    char *p = strdup(name), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

/* The file as UTF-8 lines; NULL when it cannot be read. */
static char **read_lines(const char *file, int *count)
{
    char *path = unix_path(file), *raw, *text, *line, **lines = NULL;
    FILE *f = fopen(path, "rb");
    long len;
    *count = 0;
    free(path);
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    len = ftell(f);
    fseek(f, 0, SEEK_SET);
    raw = malloc(len + 1);
    len = (long)fread(raw, 1, len, f);
    fclose(f);
    text = convert("CP932", "UTF-8", raw, len);
    free(raw);
    lines = malloc(sizeof(char *) * (strlen(text) + 2));
    for (line = strtok(text, "\r\n"); line; line = strtok(NULL, "\r\n"))
        lines[(*count)++] = strdup(line);
    free(text);
    return lines;
}

static int write_lines(const char *file, char **lines, int count)
{
    size_t total = 1;
    int i;
    char *text, *raw, *path = unix_path(file);
    FILE *f;
    for (i = 0; i < count; i++) if (lines[i]) total += strlen(lines[i]) + 2;
    text = calloc(total, 1);
    for (i = 0; i < count; i++) if (lines[i]) { strcat(text, lines[i]); strcat(text, "\r\n"); }
    raw = convert("UTF-8", "CP932", text, strlen(text));
    f = fopen(path, "wb");
    free(path);
    if (f) { fwrite(raw, 1, strlen(raw), f); fclose(f); }
    free(text);
    free(raw);
    return f != NULL;
}

static void free_lines(char **lines, int count)
{
    int i;
    for (i = 0; i < count; i++) free(lines[i]);
    free(lines);
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Section name of a "[name]" line (written into buf), or NULL. */
static const char *section_of(const char *line, char *buf, size_t size)
{
    const char *s = line, *e;
    while (isspace((unsigned char)*s)) s++;
    if (*s != '[' || !(e = strchr(s, ']'))) return NULL;
    snprintf(buf, size, "%.*s", (int)(e - s - 1), s + 1);
    return trim(buf);
}

/* Key name of a "key=value" line (written into buf), or NULL. */
static const char *key_of(const char *line, char *buf, size_t size)
{
    const char *eq = strchr(line, '=');
    if (!eq) return NULL;
    snprintf(buf, size, "%.*s", (int)(eq - line), line);
    return trim(buf);
}

/* Index of the section's header line, or -1. */
static int find_section(char **lines, int count, const char *section)
{
    char buf[1024];
    int i;
    const char *name;
    for (i = 0; i < count; i++)
        if (lines[i] && (name = section_of(lines[i], buf, sizeof buf)) && !strcasecmp(name, section))
            return i;
    return -1;
}

/* Index past the section's last line. */
static int section_end(char **lines, int count, int head)
{
    char buf[1024];
    int i;
    for (i = head + 1; i < count; i++)
        if (lines[i] && section_of(lines[i], buf, sizeof buf)) break;
    return i;
}

/* Appends a NUL-terminated item to a list buffer; returns 0 when it is full. */
static int put_item(char *out, int size, int *pos, const char *item)
{
    int len = (int)strlen(item);
    if (*pos + len + 2 > size) return 0;
    memcpy(out + *pos, item, len + 1);
    *pos += len + 1;
    return 1;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *out, int size, const char *file)
{
    int count, i, head, end, pos = 0;
    char **lines = read_lines(file, &count), buf[1024], *value = NULL;
    const char *name;
    if (size <= 0) { free_lines(lines, count); return 0; }
    out[0] = 0;
    if (!section || !key) {
        /* lists: section names, or the keys of one section, each ended by NUL, then a NUL */
        head = section ? find_section(lines, count, section) : -1;
        if (!section || head >= 0) {
            end = section ? section_end(lines, count, head) : count;
            for (i = section ? head + 1 : 0; i < end; i++) {
                name = section ? key_of(lines[i], buf, sizeof buf) : section_of(lines[i], buf, sizeof buf);
                if (name && !put_item(out, size, &pos, name)) break;
            }
        }
        out[pos] = 0;
        if (pos + 1 < size) out[pos + 1] = 0;
        free_lines(lines, count);
        return pos;
    }
    head = find_section(lines, count, section);
    if (head >= 0) {
        end = section_end(lines, count, head);
        for (i = head + 1; i < end && !value; i++)
            if ((name = key_of(lines[i], buf, sizeof buf)) && !strcasecmp(name, key))
                value = trim(strchr(lines[i], '=') + 1);
    }
    if (value) {
        size_t len = strlen(value);
        if (len >= 2 && ((value[0] == '"' && value[len - 1] == '"') || (value[0] == '\'' && value[len - 1] == '\''))) {
            value[len - 1] = 0;
            value++;
        }
    } else {
        value = def ? strcpy(buf, def) : strcpy(buf, "");
        value = trim(value);
    }
    snprintf(out, size, "%s", value);
    free_lines(lines, count);
    return (int)strlen(out);
}

static char *join(const char *a, const char *sep, const char *b)
{
    char *s = malloc(strlen(a) + strlen(sep) + strlen(b) + 1);
    sprintf(s, "%s%s%s", a, sep, b);
    return s;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    int count, i, head, end, found = -1, ok;
    char **lines = read_lines(file, &count), **grown, buf[1024];
    const char *name;
    if (!section) { free_lines(lines, count); return 0; }
    grown = malloc(sizeof(char *) * (count + 3));
    for (i = 0; i < count; i++) grown[i] = lines[i];
    free(lines);
    lines = grown;
    head = find_section(lines, count, section);
    if (!key) {                      /* drop the whole section */
        if (head >= 0)
            for (i = head, end = section_end(lines, count, head); i < end; i++) { free(lines[i]); lines[i] = NULL; }
    } else if (head < 0) {
        if (value) {
            lines[count++] = join("[", section, "]");
            lines[count++] = join(key, "=", value);
        }
    } else {
        end = section_end(lines, count, head);
        for (i = head + 1; i < end && found < 0; i++)
            if ((name = key_of(lines[i], buf, sizeof buf)) && !strcasecmp(name, key)) found = i;
        if (found >= 0) {
            free(lines[found]);
            lines[found] = value ? join(key, "=", value) : NULL;
        } else if (value) {
            while (end > head + 1 && trim(strcpy(buf, lines[end - 1]))[0] == 0) end--;
            memmove(lines + end + 1, lines + end, sizeof(char *) * (count - end));
            lines[end] = join(key, "=", value);
            count++;
        }
    }
    ok = write_lines(file, lines, count);
    free_lines(lines, count);
    return ok;
}

int WritePrivateProfileSectionA(const char *section, const char *data, const char *file)
{
    int count, i, head, ok, n = 0;
    const char *p;
    char **lines = read_lines(file, &count), **out;
    for (p = data; p && *p; p += strlen(p) + 1) n++;
    out = malloc(sizeof(char *) * (count + n + 2));
    head = find_section(lines, count, section);
    if (head >= 0) {
        int end = section_end(lines, count, head);
        for (i = 0; i <= head; i++) out[i] = lines[i];
        for (i = head + 1; i < end; i++) free(lines[i]);
        n = head + 1;
        for (p = data; p && *p; p += strlen(p) + 1) out[n++] = strdup(p);
        for (i = end; i < count; i++) out[n++] = lines[i];
    } else {
        for (i = 0; i < count; i++) out[i] = lines[i];
        n = count;
        out[n++] = join("[", section, "]");
        for (p = data; p && *p; p += strlen(p) + 1) out[n++] = strdup(p);
    }
    free(lines);
    ok = write_lines(file, out, n);
    free_lines(out, n);
    return ok;
}

/* ---- kernel32: files, atoms, processes, timers ---- */
/* There is no restart here that could delete or move the file later: the request fails. */
int MoveFileExA(const char *existing, const char *newname, int flags) { (void)existing; (void)newname; (void)flags; return 0; }

static char *atoms[0x4000];
int GlobalAddAtomA(const char *name)
{
    int i;
    for (i = 1; i < 0x4000; i++) if (atoms[i] && !strcmp(atoms[i], name)) return 0xC000 + i;
    for (i = 1; i < 0x4000; i++) if (!atoms[i]) { atoms[i] = strdup(name); return 0xC000 + i; }
    return 0;
}
int GlobalDeleteAtom(int atom)
{
    int i = atom - 0xC000;
    if (i > 0 && i < 0x4000 && atoms[i]) { free(atoms[i]); atoms[i] = NULL; }
    return 0;
}

int OpenProcess(int access, int inherit, int pid) { (void)access; (void)inherit; (void)pid; return 0; }
void *VirtualAllocEx(void *p, void *a, int s, int t, int f) { (void)p; (void)a; (void)s; (void)t; (void)f; return NULL; }

/* A waitable timer is a handle that remembers its due time; nothing here wakes a sleeping machine. */
struct waitable_timer { long long due; };
void *CreateWaitableTimerA(int attributes, int manual, const char *name)
{
    (void)attributes; (void)manual; (void)name;
    return calloc(1, sizeof(struct waitable_timer));
}
int SetWaitableTimer(void *timer, const long long *due, int period, int routine, int arg, int resume)
{
    (void)period; (void)routine; (void)arg; (void)resume;
    if (!timer) return 0;
    ((struct waitable_timer *)timer)->due = *due;
    return 1;
}
int CancelWaitableTimer(void *timer) { return timer != NULL; }
int CloseHandle(void *handle) { free(handle); return 1; }

/* ---- user32 and shell32: a desktop without the windows asked for ---- */
int FindWindowA(const char *cls, const char *title) { (void)cls; (void)title; return 0; }
int FindWindowExA(int parent, int after, const char *cls, const char *title) { (void)parent; (void)after; (void)cls; (void)title; return 0; }
int GetWindowTextA(int hwnd, char *buf, int size) { (void)hwnd; if (size > 0) buf[0] = 0; return 0; }
int GetClassNameA(int hwnd, char *buf, int size) { (void)hwnd; if (size > 0) buf[0] = 0; return 0; }
int SetWindowTextA(int hwnd, const char *text) { (void)hwnd; (void)text; return 0; }
int IsWindow(int hwnd) { (void)hwnd; return 0; }
int IsWindowVisible(int hwnd) { (void)hwnd; return 0; }
int GetLastActivePopup(int hwnd) { return hwnd; }
int GetParent(int hwnd) { (void)hwnd; return 0; }
int GetWindow(int hwnd, int cmd) { (void)hwnd; (void)cmd; return 0; }
int GetDesktopWindow(void) { return 0; }
int GetForegroundWindow(void) { return 0; }
int SetForegroundWindow(int hwnd) { (void)hwnd; return 0; }
int SetFocus(int hwnd) { (void)hwnd; return 0; }
int PostMessageA(int hwnd, int msg, int w, int l) { (void)hwnd; (void)msg; (void)w; (void)l; return 0; }
int SendMessageA(int hwnd, int msg, int w, int l) { (void)hwnd; (void)msg; (void)w; (void)l; return 0; }
int SendMessageTimeoutA(int hwnd, int msg, int w, int l, int flags, int timeout, int result)
{ (void)hwnd; (void)msg; (void)w; (void)l; (void)flags; (void)timeout; (void)result; return 0; }
int EnumChildWindows(int parent, void *proc, int l) { (void)parent; (void)proc; (void)l; return 0; }
int GetWindowLongA(int hwnd, int index) { (void)hwnd; (void)index; return 0; }
int GetWindowThreadProcessId(int hwnd, int *pid) { (void)hwnd; if (pid) *pid = 0; return 0; }
int GetWindowRect(int hwnd, void *rect) { (void)hwnd; (void)rect; return 0; }
int GetClientRect(int hwnd, void *rect) { (void)hwnd; (void)rect; return 0; }
int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags)
{ (void)hwnd; (void)after; (void)x; (void)y; (void)cx; (void)cy; (void)flags; return 0; }
/* A hot key is registered and stays unpressed: no keyboard reaches it here. */
int RegisterHotKey(void *hwnd, int id, int mods, int vk) { (void)hwnd; (void)id; (void)mods; (void)vk; return 1; }
int UnregisterHotKey(void *hwnd, int id) { (void)hwnd; (void)id; return 1; }
int MsgWaitForMultipleObjects(int n, void **handles, int all, int ms, int mask)
{ (void)n; (void)handles; (void)all; (void)mask; if (ms > 0) usleep((useconds_t)ms * 1000); return 258; }
void *SHGetFileInfo(const char *path, int attrs, void *info, int size, int flags)
{ (void)path; (void)attrs; (void)info; (void)size; (void)flags; return NULL; }
