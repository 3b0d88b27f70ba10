/*
 * Stand-in for Windows' user32.dll, for running TestComm under Mono on X11. Not Windows' code.
 * It holds only what Communicator calls: FindWindow, PostMessage, SendMessage (WM_COPYDATA) and
 * DestroyWindow. Windows are looked up on the X display; a message is posted to another
 * process's Communicator as the ClientMessage that Mono's message loop takes as a posted message.
 * WM_COPYDATA's struct and bytes are copied into a file in /dev/shm that every process loading
 * this library maps at one fixed address, below 2 GiB as the 32-bit message data needs, so the
 * receiver reads them at the same address. Load it with LD_PRELOAD (see the README).
 */
#define _GNU_SOURCE
#include <X11/Xlib.h>
#include <fcntl.h>
#include <stdint.h>
#include <string.h>
#include <sys/mman.h>
#include <unistd.h>

#define SHARED_PATH "/dev/shm/libuser32-copydata"
#define SHARED_BASE ((void *)0x20000000)
#define HEADER_SIZE 4096
#define SLOT_SIZE (1 << 20)
#define SLOTS 16

typedef struct {
    intptr_t dwData;
    int32_t cbData;
    void *lpData;
} COPYDATASTRUCT;

static char *shared; /* a slot counter in the header, then the slots */
static Display *display;

__attribute__((constructor)) static void map_shared(void)
{
    size_t size = HEADER_SIZE + (size_t)SLOT_SIZE * SLOTS;
    int fd = open(SHARED_PATH, O_RDWR | O_CREAT, 0666);
    void *p;

    if (fd < 0)
        return;
    if (ftruncate(fd, size) == 0) {
        p = mmap(SHARED_BASE, size, PROT_READ | PROT_WRITE, MAP_SHARED | MAP_FIXED_NOREPLACE, fd, 0);
        if (p == SHARED_BASE)
            shared = p;
        else if (p != MAP_FAILED)
            munmap(p, size);
    }
    close(fd);
}

static Display *open_display(void)
{
    if (!display)
        display = XOpenDisplay(NULL);
    return display;
}

/* The window whose Handle Mono gives a top-level window named lpWindowName: its child. */
void *FindWindow(const char *lpClassName, const char *lpWindowName)
{
    Display *d = open_display();
    Window root, parent, *tops = NULL, *kids, found = 0;
    unsigned int ntops = 0, nkids, i;
    char *title;

    if (!d || !lpWindowName || !XQueryTree(d, DefaultRootWindow(d), &root, &parent, &tops, &ntops))
        return NULL;
    for (i = 0; i < ntops && !found; i++) {
        title = NULL;
        if (XFetchName(d, tops[i], &title) && strcmp(title, lpWindowName) == 0
            && XQueryTree(d, tops[i], &root, &parent, &kids, &nkids) && kids) {
            found = kids[0];
            XFree(kids);
        }
        if (title)
            XFree(title);
    }
    if (tops)
        XFree(tops);
    return (void *)found;
}

int PostMessage(void *hWnd, unsigned int Msg, intptr_t wParam, intptr_t lParam)
{
    Display *d = open_display();
    XEvent ev;
    Status sent;

    if (!d || !hWnd)
        return 0;
    memset(&ev, 0, sizeof ev);
    ev.xclient.type = ClientMessage;
    ev.xclient.window = (Window)hWnd;
    ev.xclient.message_type = XInternAtom(d, "_SWF_PostMessageAtom", False);
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = (long)hWnd;
    ev.xclient.data.l[1] = Msg;
    ev.xclient.data.l[2] = wParam;
    ev.xclient.data.l[3] = lParam;
    sent = XSendEvent(d, (Window)hWnd, False, NoEventMask, &ev);
    XFlush(d);
    return sent != 0;
}

/* Posts the message with lParam pointing at a shared copy of the COPYDATASTRUCT and its bytes.
 * Like a Communicator's WndProc, which hands WM_COPYDATA on to DefWndProc, it answers 0. */
int SendMessage(void *hWnd, int Msg, int wParam, const COPYDATASTRUCT *lParam)
{
    COPYDATASTRUCT *copy;

    if (!shared || lParam->cbData < 0 || (size_t)lParam->cbData > SLOT_SIZE - sizeof *copy)
        return 0;
    copy = (COPYDATASTRUCT *)(shared + HEADER_SIZE
                              + (size_t)(__sync_fetch_and_add((unsigned int *)shared, 1) % SLOTS) * SLOT_SIZE);
    copy->dwData = lParam->dwData;
    copy->cbData = lParam->cbData;
    copy->lpData = copy + 1;
    memcpy(copy->lpData, lParam->lpData, lParam->cbData);
    PostMessage(hWnd, Msg, wParam, (intptr_t)copy);
    return 0;
}

/* Destroys the top-level window that holds hWnd: its parent, when that is not the root. */
int DestroyWindow(void *hWnd)
{
    Display *d = open_display();
    Window root, parent, *kids = NULL;
    unsigned int nkids;

    if (!d || !hWnd || !XQueryTree(d, (Window)hWnd, &root, &parent, &kids, &nkids))
        return 0;
    if (kids)
        XFree(kids);
    XDestroyWindow(d, parent != root ? parent : (Window)hWnd);
    XFlush(d);
    return 1;
}
