/*
 * Stand-in for coredll.dll, the handheld's system library, as far as the field program calls it:
 * SetLocalTime. It does not touch this machine's clock: it appends the time it was asked to set,
 * as "YYYY-MM-DD hh:mm:ss", to the file named by the environment variable COREDLL_CLOCK
 * (default /tmp/coredll-clock.txt), where a run can read it.
 *
 * Build: gcc -shared -fPIC -o libcoredll.so coredll.c
 */
#include <stdio.h>
#include <stdlib.h>

typedef struct {
    short year, month, dayOfWeek, day, hour, minute, second, milliseconds;
} SYSTEMTIME;

int SetLocalTime(const SYSTEMTIME *t)
{
    const char *path = getenv("COREDLL_CLOCK");
    FILE *f = fopen(path && *path ? path : "/tmp/coredll-clock.txt", "a");
    if (!f)
        return 0;
    fprintf(f, "%04d-%02d-%02d %02d:%02d:%02d\n", t->year, t->month, t->day, t->hour, t->minute, t->second);
    fclose(f);
    return 1;
}
