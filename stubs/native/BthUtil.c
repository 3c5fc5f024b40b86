/* Stand-in for Windows Mobile's Bluetooth radio driver BthUtil.dll. The radio's mode (0 off,
   1 connectable, 2 discoverable) lives in a small state file, $DRABEZO_RADIO or
   /tmp/drabezo-radio, so that it lasts between runs as a radio's does; it starts off. */
#include <stdio.h>
#include <stdlib.h>

static const char *state_file(void)
{
    const char *path = getenv("DRABEZO_RADIO");
    return path && *path ? path : "/tmp/drabezo-radio";
}

int BthGetMode(int *mode)
{
    FILE *f = fopen(state_file(), "r");
    *mode = 0;
    if (f) {
        if (fscanf(f, "%d", mode) != 1)
            *mode = 0;
        fclose(f);
    }
    return 0;
}

int BthSetMode(int mode)
{
    FILE *f = fopen(state_file(), "w");
    if (!f)
        return 1;
    fprintf(f, "%d\n", mode);
    fclose(f);
    return 0;
}
