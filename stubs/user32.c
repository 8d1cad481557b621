/* Stand-in for Windows' user32.dll: prints the wallpaper path that it is given. */
#include <stdio.h>

int SystemParametersInfo(int action, int param, const char *path, int flags)
{
    if (action != 20)
        return 0;
    printf("wallpaper: %s\n", path);
    return 1;
}
