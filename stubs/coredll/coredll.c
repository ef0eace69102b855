/* Stand-in for coredll, the Windows CE system library: only the three calls this program
   reaches on this machine. Built by src/GALBERA.vbproj with gcc into libcoredll.so. */
#include <stdint.h>
#include <time.h>

int32_t QueryPerformanceFrequency(int64_t *frequency)
{
    *frequency = 1000000000LL;
    return 1;
}

int32_t QueryPerformanceCounter(int64_t *counter)
{
    struct timespec ts;
    if (clock_gettime(CLOCK_MONOTONIC, &ts) != 0)
        return 0;
    *counter = (int64_t)ts.tv_sec * 1000000000LL + ts.tv_nsec;
    return 1;
}

/* Answers as a system that is not Windows CE: the call fails, so no platform name comes back. */
int32_t SystemParametersInfo(int32_t action, int32_t param, void *buffer, int32_t winIni)
{
    (void)action; (void)param; (void)buffer; (void)winIni;
    return 0;
}
