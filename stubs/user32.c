/* Stand-in for Windows' user32.dll, which this machine lacks. There is no Windows desktop here,
   so SetWinEventHook only hands back a new non-zero hook handle and no window event is ever sent. */
#include <stdint.h>

static intptr_t last_hook;

void *SetWinEventHook(uint32_t eventMin, uint32_t eventMax, void *hmodWinEventProc,
                      void *lpfnWinEventProc, uint32_t idProcess, uint32_t idThread,
                      uint32_t dwFlags)
{
    return (void *)++last_hook;
}
