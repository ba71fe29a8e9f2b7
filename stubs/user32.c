/*
 * Stand-in for the Windows desktop's user32.dll, which Mono cannot have here. It serves only
 * SystemParametersInfo as DesktopInfo.SetWallpaper calls it: for SPI_SETDESKWALLPAPER it checks
 * that the image file opens, tells on stdout which file became the wallpaper and returns 1;
 * any other action, or a file that does not open, returns 0.
 */
#include <stdio.h>

#define SPI_SETDESKWALLPAPER 20

int SystemParametersInfo(int uAction, int uParam, const char *lpvParam, int fuWinIni)
{
    FILE *image;
    if (uAction != SPI_SETDESKWALLPAPER || lpvParam == NULL)
        return 0;
    image = fopen(lpvParam, "rb");
    if (image == NULL)
        return 0;
    fclose(image);
    printf("wallpaper: %s\n", lpvParam);
    fflush(stdout);
    return 1;
}
