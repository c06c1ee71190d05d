/*
 * Stand-in for the three communication servers ZENMELINComm.exe, ZENMELINCommBioMetrics.exe and
 * ZENMELINFingerprintSVR_UC.exe. The real servers work off the queue tables and command the door
 * controllers and biometric readers; they are not rebuilt here. This program is built once per
 * name into bin/: it starts with whatever arguments it is given and stays running until it is
 * killed, so that ZenroTor can start the servers and find and stop them by name.
 */
#include <unistd.h>

int main(void)
{
    for (;;)
        pause();
}
