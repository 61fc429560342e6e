/* Stand-in for the one Windows user32 entry that the plug-ins reach here: FindWindowA. There are
 * no Windows windows under Mono, so no window is ever found and the answer is a null handle. */
#include <stddef.h>

void *FindWindowA(const char *className, const char *windowName)
{
    (void)className;
    (void)windowName;
    return NULL;
}
