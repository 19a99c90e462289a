/* Stand-in for Windows' user32.dll: the two functions that Epostrelaystart.Disable calls.
   There is no window menu here; EnableMenuItem keeps each item's state and answers with the
   previous one (0 enabled, 1 grayed), as user32 does. scripts/services builds it into
   libuser32.dll.so, which Mono finds on LD_LIBRARY_PATH for DllImport "user32.dll". */
#define MAX_ITEMS 64

static struct { int menu, item, state; } items[MAX_ITEMS];
static int count;

int GetSystemMenu(int hwnd, int revert)
{
    return revert ? 0 : hwnd;
}

int EnableMenuItem(int menu, int item, int enable)
{
    int i, previous;
    for (i = 0; i < count; i++)
        if (items[i].menu == menu && items[i].item == item) {
            previous = items[i].state;
            items[i].state = enable & 3;
            return previous;
        }
    if (count == MAX_ITEMS)
        return -1;
    items[count].menu = menu;
    items[count].item = item;
    items[count].state = enable & 3;
    count++;
    return 0;
}
