/* Stand-in for HtmlHelpA of Windows' HTML Help viewer (hhctrl.ocx), which these machines lack.
 * It shows nothing: it writes one line to standard output naming the help file and the topic
 * (the text after "::") that it was asked to show, and returns no window. */
#include <stdio.h>
#include <string.h>

void *HtmlHelpA(void *hwndCaller, const char *file, unsigned int command, unsigned long data)
{
    const char *topic = strstr(file, "::");
    (void)hwndCaller;
    (void)command;
    (void)data;
    printf("HTML Help: help file %.*s, topic %s\n", (int)(topic ? (size_t)(topic - file) : strlen(file)), file,
           topic ? topic + 2 : "");
    fflush(stdout);
    return NULL;
}
