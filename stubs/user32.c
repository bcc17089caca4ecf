/* Stand-in for the host's main window, which can't be had here: the PostMessageA that ObleRa's
   Save calls to refresh the host's view. It writes the message that it got to standard error
   and returns 1, as a posted message does. See the README. */
#include <stdio.h>

long long PostMessageA(int hwnd, int wMsg, int wParam, int lParam)
{
    fprintf(stderr, "PostMessage: window %d, message 0x%X, wParam 0x%X, lParam %d\n", hwnd, wMsg, wParam, lParam);
    return 1;
}
