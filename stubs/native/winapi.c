/* Stand-in for the Windows DLL functions the program calls through Declare (kernel32, user32,
   shell32): INI files, performance counter, lock-key state, cursor and window coordinates
   through Xlib (loaded with dlopen, so the library also loads where X is absent), and
   ShellExecute through xdg-open. Built as libwinapi.so; App.config maps the DLL names to it. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>
#include <unistd.h>
#include <sys/wait.h>
#include <X11/Xlib.h>
#include <X11/XKBlib.h>
#include <X11/keysym.h>

/* ---- INI files ---- */

/* Windows paths: backslashes become slashes. */
static char *unix_path(const char *p)
{
    char *s = strdup(p), *c;
    for (c = s; *c; c++)
        if (*c == '\\') *c = '/';
    return s;
}

/* Whole file as a NUL-terminated string, "" when it cannot be read. */
static char *read_file(const char *name)
{
    char *path = unix_path(name), *buf;
    FILE *f = fopen(path, "rb");
    long n = 0;
    free(path);
    if (f && fseek(f, 0, SEEK_END) == 0) n = ftell(f), rewind(f);
    buf = calloc(n + 2, 1);  /* one spare byte for a missing last line end */
    if (f) n = fread(buf, 1, n, f), buf[n] = 0, fclose(f);
    return buf;
}

/* Trims blanks from [*b, *e). */
static void trim(const char **b, const char **e)
{
    while (*b < *e && (**b == ' ' || **b == '\t')) (*b)++;
    while (*e > *b && ((*e)[-1] == ' ' || (*e)[-1] == '\t' || (*e)[-1] == '\r')) (*e)--;
}

/* Section and key names match without case and, as on Windows, without the blanks at either
   end of the name given. */
static int same(const char *b, const char *e, const char *name)
{
    const char *nb = name, *ne = name + strlen(name);
    trim(&nb, &ne);
    return e - b == ne - nb && strncasecmp(b, nb, e - b) == 0;
}

/* One line [b, e): returns 1 for a section header (name in *nb..*ne), 2 for key=value (key in
   *nb..*ne, value in *vb..*ve), 0 otherwise. */
static int parse_line(const char *b, const char *e, const char **nb, const char **ne,
                      const char **vb, const char **ve)
{
    const char *eq;
    trim(&b, &e);
    if (b < e && *b == '[') {
        for (*nb = b + 1, *ne = *nb; *ne < e && **ne != ']'; (*ne)++) {}
        trim(nb, ne);
        return 1;
    }
    eq = memchr(b, '=', e - b);
    if (!eq || *b == ';') return 0;
    *nb = b, *ne = eq, *vb = eq + 1, *ve = e;
    trim(nb, ne), trim(vb, ve);
    return 2;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *out, int size, const char *file)
{
    char *text = read_file(file), *line, *end;
    const char *nb, *ne, *vb = NULL, *ve = NULL;
    int in = 0, found = 0, n, chars;
    for (line = text; !found && *line; line = *end ? end + 1 : end) {
        end = strchr(line, '\n');
        if (!end) end = line + strlen(line);
        switch (parse_line(line, end, &nb, &ne, &vb, &ve)) {
        case 1: in = same(nb, ne, section); break;
        case 2: found = in && same(nb, ne, key); break;
        }
    }
    if (found) {
        /* A value in matching quotes loses them, as on Windows. */
        if (ve - vb >= 2 && (*vb == '"' || *vb == '\'') && ve[-1] == *vb) vb++, ve--;
    } else {
        /* The default loses its trailing blanks. */
        vb = def, ve = vb + strlen(vb);
        while (ve > vb && ve[-1] == ' ') ve--;
    }
    /* Mono hands ANSI strings over as UTF-8: a value is cut between characters, and the count
       is of characters (not bytes), which is what Left$ on the VB side needs. */
    n = (int)(ve - vb);
    if (n > size - 1) {
        n = size > 0 ? size - 1 : 0;
        while (n > 0 && (vb[n] & 0xC0) == 0x80) n--;
    }
    if (size > 0) memcpy(out, vb, n), out[n] = 0;
    for (chars = 0; n > 0; n--) chars += (vb[n - 1] & 0xC0) != 0x80;
    free(text);
    return chars;
}

/* Writes key=value into the section, creating file, section or key as needed; a new key goes
   after the section's last line that is not blank. Section and key are written without the
   blanks at their ends. (Mono cannot pass Nothing for these strings, so there is no delete
   form.) */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *text = read_file(file), *line, *end, *path, *ins = NULL;
    const char *nb, *ne, *vb, *ve, *sb = section, *se = section + strlen(section), *kb = key,
               *ke = key + strlen(key);
    int in = 0, done = 0, ok;
    char *entry = malloc(strlen(key) + strlen(value) + 4), *out, *o;
    FILE *f;
    trim(&sb, &se), trim(&kb, &ke);
    sprintf(entry, "%.*s=%s\r\n", (int)(ke - kb), kb, value);
    o = out = malloc(strlen(text) + strlen(section) + strlen(entry) + 8);
    for (line = text; *line; line = *end ? end + 1 : end) {
        int kind;
        end = strchr(line, '\n');
        if (!end) end = line + strlen(line);
        kind = parse_line(line, end, &nb, &ne, &vb, &ve);
        if (kind == 1) in = same(nb, ne, section);
        if (in && kind == 2 && same(nb, ne, key)) {
            if (!done) o = stpcpy(o, entry), done = 1;
            continue;
        }
        if (!*end && end > line) *end = '\n', end[1] = 0;  /* the last line gets its line end */
        memcpy(o, line, end - line + (*end != 0)), o += end - line + (*end != 0);
        if (in && !done && (nb = line, ne = end, trim(&nb, &ne), ne > nb)) ins = o;
    }
    if (!done && ins) {
        memmove(ins + strlen(entry), ins, o - ins), memcpy(ins, entry, strlen(entry));
        o += strlen(entry);
    } else if (!done) {
        o += sprintf(o, "[%.*s]\r\n%s", (int)(se - sb), sb, entry);
    }
    path = unix_path(file);
    f = fopen(path, "wb");
    ok = f && fwrite(out, 1, o - out, f) == (size_t)(o - out);
    if (f) ok = (fclose(f) == 0) && ok;
    free(path), free(out), free(text), free(entry);
    return ok;
}

/* ---- Clock ---- */

int QueryPerformanceFrequency(int64_t *freq)
{
    *freq = 1000000000;
    return 1;
}

int QueryPerformanceCounter(int64_t *count)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    *count = (int64_t)t.tv_sec * 1000000000 + t.tv_nsec;
    return 1;
}

/* ---- X display ---- */

static struct {
    int tried;
    Display *dpy;
    Display *(*OpenDisplay)(const char *);
    Atom (*InternAtom)(Display *, const char *, Bool);
    Bool (*GetNamedIndicator)(Display *, Atom, int *, Bool *, XkbIndicatorMapPtr, Bool *);
    KeyCode (*KeysymToKeycode)(Display *, KeySym);
    int (*QueryKeymap)(Display *, char *);
    Bool (*TranslateCoordinates)(Display *, Window, Window, int, int, int *, int *, Window *);
    int (*WarpPointer)(Display *, Window, Window, int, int, unsigned, unsigned, int, int);
    int (*Sync)(Display *, Bool);
    XErrorHandler (*SetErrorHandler)(XErrorHandler);
} x;

/* The display named by $DISPLAY, or NULL when there is none or no libX11. */
static Display *display(void)
{
    void *lib;
    if (x.tried) return x.dpy;
    x.tried = 1;
    if (!getenv("DISPLAY") || !(lib = dlopen("libX11.so.6", RTLD_LAZY))) return NULL;
    x.OpenDisplay = dlsym(lib, "XOpenDisplay");
    x.InternAtom = dlsym(lib, "XInternAtom");
    x.GetNamedIndicator = dlsym(lib, "XkbGetNamedIndicator");
    x.KeysymToKeycode = dlsym(lib, "XKeysymToKeycode");
    x.QueryKeymap = dlsym(lib, "XQueryKeymap");
    x.TranslateCoordinates = dlsym(lib, "XTranslateCoordinates");
    x.WarpPointer = dlsym(lib, "XWarpPointer");
    x.Sync = dlsym(lib, "XSync");
    x.SetErrorHandler = dlsym(lib, "XSetErrorHandler");
    x.dpy = x.OpenDisplay(NULL);
    return x.dpy;
}

/* Low bit: lock on; high bits (0xFF80): key held. Only Num Lock and Caps Lock are known. */
short GetKeyState(int vk)
{
    Display *d = display();
    const char *name = vk == 0x90 ? "Num Lock" : vk == 0x14 ? "Caps Lock" : NULL;
    char keys[32];
    Bool on = False;
    KeyCode kc;
    short r = 0;
    if (!d || !name) return 0;
    if (x.GetNamedIndicator(d, x.InternAtom(d, name, False), NULL, &on, NULL, NULL) && on) r = 1;
    kc = x.KeysymToKeycode(d, vk == 0x90 ? XK_Num_Lock : XK_Caps_Lock);
    x.QueryKeymap(d, keys);
    if (kc && (keys[kc / 8] & (1 << (kc % 8)))) r |= (short)0xFF80;
    return r;
}

static int x_failed;
static int on_x_error(Display *d, XErrorEvent *e) { (void)d, (void)e; x_failed = 1; return 0; }

/* Under Mono's X11 driver a Control.Handle is the X window of the control's client area. */
int ClientToScreen(int hwnd, int *pt)
{
    Display *d = display();
    XErrorHandler old;
    Window child;
    int sx, sy;
    if (!d) return 0;
    x_failed = 0;
    old = x.SetErrorHandler(on_x_error);
    if (!x.TranslateCoordinates(d, (Window)(unsigned)hwnd, DefaultRootWindow(d), pt[0], pt[1], &sx, &sy, &child))
        x_failed = 1;
    x.Sync(d, False);
    x.SetErrorHandler(old);
    if (x_failed) return 0;
    pt[0] = sx, pt[1] = sy;
    return 1;
}

int SetCursorPos(int px, int py)
{
    Display *d = display();
    if (!d) return 0;
    x.WarpPointer(d, None, DefaultRootWindow(d), 0, 0, 0, 0, px, py);
    x.Sync(d, False);
    return 1;
}

/* ---- Shell ---- */

/* Hands the file or address to xdg-open. Returns 42 (> 32: success) once it is started, 31
   (SE_ERR_NOASSOC) when there is no xdg-open, 0 when it could not be started. */
int ShellExecuteA(int hwnd, const char *op, const char *file, const char *params,
                  const char *dir, int show)
{
    char *path = getenv("PATH") ? strdup(getenv("PATH")) : strdup("/usr/bin:/bin"), *p, *save;
    char exe[4096];
    int found = 0, status;
    pid_t pid;
    (void)hwnd, (void)op, (void)params, (void)dir, (void)show;
    for (p = strtok_r(path, ":", &save); p && !found; p = strtok_r(NULL, ":", &save))
        snprintf(exe, sizeof exe, "%s/xdg-open", p), found = access(exe, X_OK) == 0;
    free(path);
    if (!found) return 31;
    /* The middle child exits at once, so the opener is not left as a zombie of this process. */
    pid = fork();
    if (pid == 0) {
        if (fork() == 0) {
            execl(exe, "xdg-open", file, (char *)NULL);
            _exit(127);
        }
        _exit(0);
    }
    if (pid < 0 || waitpid(pid, &status, 0) < 0) return 0;
    return 42;
}
