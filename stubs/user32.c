/* Stand-in for the Windows clipboard of user32.dll, built as libuser32.so for Mono's DllImport.
 * Only the four functions that Form1 calls: one clipboard in this process, opened by one window at
 * a time, keeping one handle for each format that is set while it is open. */
#define FORMATS 32

static int open_, owner;
static struct { int format, handle; } data[FORMATS];
static int count;

int OpenClipboard(int hwnd)
{
    if (open_ && owner != hwnd)
        return 0;
    open_ = 1;
    owner = hwnd;
    return 1;
}

int EmptyClipboard(void)
{
    if (!open_)
        return 0;
    count = 0;
    return 1;
}

int SetClipboardData(int format, int handle)
{
    int i;
    if (!open_)
        return 0;
    for (i = 0; i < count && data[i].format != format; i++)
        ;
    if (i == FORMATS)
        return 0;
    if (i == count)
        count++;
    data[i].format = format;
    data[i].handle = handle;
    return handle;
}

int CloseClipboard(void)
{
    if (!open_)
        return 0;
    open_ = 0;
    return 1;
}
