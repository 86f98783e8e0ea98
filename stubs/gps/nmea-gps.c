/*
 * Stand-in for the GPS receiver (a device): opens a pseudo-terminal, prints the path of its
 * slave side (for SYGPS.xml or the GPS settings form, where SerialPort opens it), then writes
 * an NMEA 0183 $GPRMC and $GPGGA sentence, with checksums, once a second for the fix it is given:
 *
 *   nmea-gps LAT LON ALT SATS [YYYY-MM-DDThh:mm:ss]
 *
 * LAT and LON in decimal degrees (negative: south, west), ALT in metres; the UTC time starts at
 * the given one (default: now) and runs on.
 *
 * Build: gcc -o nmea-gps nmea-gps.c
 */
#define _DEFAULT_SOURCE
#define _XOPEN_SOURCE 600
#include <fcntl.h>
#include <math.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

/* ddmm.mmmm (or dddmm.mmmm) and the hemisphere letter. */
static void coord(char *out, double deg, int width, char pos, char neg)
{
    double a = fabs(deg);
    int d = (int)a;
    sprintf(out, "%0*d%07.4f,%c", width, d, (a - d) * 60.0, deg < 0 ? neg : pos);
}

static void sentence(int fd, const char *body)
{
    unsigned char sum = 0;
    char line[200];
    for (const char *p = body; *p; p++)
        sum ^= (unsigned char)*p;
    int n = snprintf(line, sizeof line, "$%s*%02X\r\n", body, sum);
    if (write(fd, line, n) < 0) {
        /* nobody reads the port yet: the line is dropped */
    }
}

int main(int argc, char **argv)
{
    if (argc < 5) {
        fprintf(stderr, "usage: %s LAT LON ALT SATS [YYYY-MM-DDThh:mm:ss]\n", argv[0]);
        return 2;
    }
    double lat = atof(argv[1]), lon = atof(argv[2]), alt = atof(argv[3]);
    int sats = atoi(argv[4]);
    time_t t = time(NULL);
    if (argc > 5) {
        struct tm tm = {0};
        if (!strptime(argv[5], "%Y-%m-%dT%H:%M:%S", &tm)) {
            fprintf(stderr, "bad time: %s\n", argv[5]);
            return 2;
        }
        t = timegm(&tm);
    }
    int fd = posix_openpt(O_RDWR | O_NOCTTY | O_NONBLOCK);
    if (fd < 0 || grantpt(fd) || unlockpt(fd)) {
        perror("pty");
        return 1;
    }
    printf("%s\n", ptsname(fd));
    fflush(stdout);

    char la[32], lo[32], body[160], hms[16], dmy[16];
    coord(la, lat, 2, 'N', 'S');
    coord(lo, lon, 3, 'E', 'W');
    for (;; t++) {
        struct tm *u = gmtime(&t);
        strftime(hms, sizeof hms, "%H%M%S.00", u);
        strftime(dmy, sizeof dmy, "%d%m%y", u);
        snprintf(body, sizeof body, "GPRMC,%s,A,%s,%s,0.0,0.0,%s,,,A", hms, la, lo, dmy);
        sentence(fd, body);
        snprintf(body, sizeof body, "GPGGA,%s,%s,%s,1,%02d,1.0,%.1f,M,47.0,M,,", hms, la, lo, sats, alt);
        sentence(fd, body);
        sleep(1);
    }
}
