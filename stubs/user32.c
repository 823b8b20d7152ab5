/* Stand-in for the Windows desktop's user32.dll, which can't be had off Windows.
   Built as libuser32.so, which Mono loads for "user32.dll". It holds only the member
   SetWallPaper calls: SystemParametersInfo, for SPI_SETDESKWALLPAPER. The desktop's
   wallpaper setting is kept as one line, the picture's path, in $HOME/.wallpaper,
   this stand-in's user profile. */
#include <stdio.h>
#include <stdlib.h>

#define SPI_SETDESKWALLPAPER 20

int SystemParametersInfo(int uAction, int uParam, const char *lpvParam, int fuWinIni)
{
    char sProfile[4096];
    FILE *f;

    if (uAction != SPI_SETDESKWALLPAPER || lpvParam == NULL) return 0;
    f = fopen(lpvParam, "rb");
    if (f == NULL) return 0;
    fclose(f);

    snprintf(sProfile, sizeof sProfile, "%s/.wallpaper", getenv("HOME"));
    f = fopen(sProfile, "w");
    if (f == NULL) return 0;
    fprintf(f, "%s\n", lpvParam);
    fclose(f);
    return 1;
}
