/* Stand-in for the FlexNet client library (libflexrtc.so) that FlexLicense.FlexAppProgram binds to.
   It stands for a licence server that always refuses: no checkout is ever granted.
   Build: gcc -shared -fPIC -o libflexrtc.so flexrtc.c */
#include <stdio.h>

#define MESSAGE_SIZE 200 /* the form hands CheckOut a StringBuilder(200) */

int Initialize(void) { return 0; }

int CheckOut(const char *feature, char *message)
{
    snprintf(message, MESSAGE_SIZE, "The license server refused to check out feature \"%s\". (-4)", feature);
    return -4;
}

void CheckIn(const char *feature) { (void)feature; }

void CleanUp(void) {}
