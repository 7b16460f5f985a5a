/* Stand-in for Word's process: an idle program whose process name is WINWORD, which is all that
 * WordUtil and WindowsUtil look for. It waits until it is killed. */
#include <unistd.h>

int main(void)
{
    for (;;) pause();
}
