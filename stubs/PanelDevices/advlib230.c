/* Stand-in for the panel PC's advlib230 (screen and watchdog), which isn't on this machine.
   The screen's state is printed on stdout; there is no watchdog here to refresh. */
#include <stdio.h>

int AdvLibInit(void)
{
    return 1;
}

static int screen(const char *state)
{
    printf("panel: screen %s\n", state);
    fflush(stdout);
    return 1;
}

int AdvLibSetScreenOn(void)
{
    return screen("on");
}

int AdvLibSetScreenOff(void)
{
    return screen("off");
}

int AdvLibWatchdogRefresh(void)
{
    return 1;
}
