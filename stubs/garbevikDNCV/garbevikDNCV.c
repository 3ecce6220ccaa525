/*
 * Stand-in for the native .NET coverage helper (garbevikDNCVStub32/64) that QuaroBex calls.
 * It keeps the collection state and reports each start and stop on standard output, with the
 * time that the collection ran; a stop without a start is reported and changes nothing.
 */
#include <stdio.h>
#include <time.h>

static int collecting = 0;
static int sessions = 0;
static struct timespec started;

void startDataCollection(void)
{
    if (collecting) {
        printf("coverage: data collection already running\n");
    } else {
        collecting = 1;
        sessions++;
        clock_gettime(CLOCK_MONOTONIC, &started);
        printf("coverage: data collection started (session %d)\n", sessions);
    }
    fflush(stdout);
}

void stopDataCollection(void)
{
    if (!collecting) {
        printf("coverage: data collection is not running\n");
    } else {
        struct timespec now;
        clock_gettime(CLOCK_MONOTONIC, &now);
        long ms = (now.tv_sec - started.tv_sec) * 1000L + (now.tv_nsec - started.tv_nsec) / 1000000L;
        collecting = 0;
        printf("coverage: data collection stopped (session %d, %ld ms)\n", sessions, ms);
    }
    fflush(stdout);
}
