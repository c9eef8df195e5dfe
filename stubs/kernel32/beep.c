/* Stand-in for kernel32.dll's Beep, the Windows speaker beep, which Linux lacks.
   Loaded with LD_PRELOAD, it is the Beep that Mono finds for [DllImport("kernel32.dll")].
   It reports each call on stderr and blocks for the duration, as the real call does. */
#include <stdio.h>
#include <unistd.h>

int Beep(int freq, int duration)
{
    fprintf(stderr, "Beep(%d, %d)\n", freq, duration);
    usleep(duration * 1000);
    return 1;
}
