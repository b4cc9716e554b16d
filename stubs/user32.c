/* Stand-in for the Windows user32.dll (not to be had here): only SetFocus, which the plug-in calls.
   There is no window to focus, so it returns no previous window. */
void *SetFocus(void *hWnd)
{
    (void)hWnd;
    return 0;
}
