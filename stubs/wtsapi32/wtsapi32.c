/* Stand-in for Windows' wtsapi32.dll and kernel32's WTSGetActiveConsoleSessionId, which can't be
   had off Windows. It holds only the four functions that failure.exe (001_Failure Module1) calls.
   The notice that Windows would show on the console session is written to standard output. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <pwd.h>

#define WTS_USER_NAME 5
#define IDOK 1

int WTSSendMessage(void *server, int sessionId, const char *title, unsigned titleLength,
                   const char *message, unsigned messageLength, unsigned style, unsigned timeout,
                   unsigned *response, int wait)
{
    printf("%s\n%s\n", title, message);
    fflush(stdout);
    if (response)
        *response = IDOK;
    return 1;
}

int WTSGetActiveConsoleSessionId(void)
{
    return (int)getsid(0);
}

int WTSQuerySessionInformation(void *server, int sessionId, int infoClass, char **buffer,
                               unsigned *bytesReturned)
{
    char name[256] = "";
    if (infoClass == WTS_USER_NAME) {
        struct passwd *pw = getpwuid(getuid());
        if (pw)
            snprintf(name, sizeof name, "%s", pw->pw_name);
    } else {
        *buffer = NULL;
        *bytesReturned = 0;
        return 0;
    }
    *buffer = strdup(name);
    *bytesReturned = (unsigned)strlen(name) + 1;
    return *buffer != NULL;
}

void WTSFreeMemory(void *memory)
{
    free(memory);
}
