/* Stand-in for the Windows shell's SHChangeNotify (shell32.dll) under Mono: there is no shell here to
   tell, so it only says on stderr what it was told, and returns. */
#include <stdio.h>

void SHChangeNotify(int wEventId, int uFlags, int *dwItem1, int *dwItem2)
{
    fprintf(stderr, "SHChangeNotify: event %#x, flags %#x\n", (unsigned int)wEventId, (unsigned int)uFlags);
}
