/* Stand-in for Windows' user32.dll: only the two calls that Form1_Shown makes. There is no
   system menu under X11, so GetSystemMenu hands back a dummy menu handle and AppendMenuA
   accepts the item without showing it. Built by stubs/setup into libuser32.so
   beside zenbeRex.exe, where Mono finds it for "user32". */
int GetSystemMenu(int hwnd, int bRevert)
{
    return 1;
}

int AppendMenuA(int hMenu, int wFlags, int wIDNewItem, const char *lpNewItem)
{
    return 1;
}
