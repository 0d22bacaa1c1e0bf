/* Stand-in for Windows user32.dll SetParent: windows here belong to Mono's own toolkit and cannot be moved into another, so it re-parents nothing and returns NULL (no previous parent), leaving the window top-level. */
#include <stdint.h>

intptr_t SetParent(int32_t hWndChild, int32_t hWndNewParent)
{
    (void)hWndChild;
    (void)hWndNewParent;
    return 0;
}
