/* Stand-in for kernel32.dll under Mono: only GetTempPathA, which Globals.GetTempDir calls.
   It fills the buffer with the temp folder (TMPDIR, else /tmp) ending in a backslash, as
   Windows does, and returns the length written, or the size needed when the buffer is short. */
#include <stdlib.h>
#include <string.h>

unsigned int GetTempPathA(unsigned int nBufferLength, char *lpBuffer)
{
    const char *dir = getenv("TMPDIR");
    size_t len;
    if (dir == NULL || *dir == '\0') dir = "/tmp";
    len = strlen(dir);
    while (len > 1 && dir[len - 1] == '/') len--;
    if (len + 2 > nBufferLength) return (unsigned int)(len + 2);
    memcpy(lpBuffer, dir, len);
    lpBuffer[len] = '\\';
    lpBuffer[len + 1] = '\0';
    return (unsigned int)(len + 1);
}
