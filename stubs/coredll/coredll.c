/* Stand-in for coredll, Windows CE's system library, with only the calls that BraneNo makes.
   There is no sound device or hardware button here: PlaySound checks what it is asked to play
   and plays nothing, the wave-out volume is one kept value, and hot keys always register. */
#include <stdio.h>

#define SND_MEMORY 0x4

static unsigned int volume = 0xFFFFFFFFu;

/* Returns 1 when asked to stop (a NULL sound), for sound bytes in memory, or when the named
   file can be opened for reading; 0 otherwise. Names are device paths, with backslashes. */
int PlaySound(const char *sound, void *hmod, int flags)
{
    char path[4096];
    size_t i;
    FILE *f;
    (void)hmod;
    if (sound == NULL || (flags & SND_MEMORY))
        return 1;
    for (i = 0; sound[i] != '\0' && i < sizeof path - 1; i++)
        path[i] = sound[i] == '\\' ? '/' : sound[i];
    path[i] = '\0';
    f = fopen(path, "rb");
    if (f == NULL)
        return 0;
    fclose(f);
    return 1;
}

int waveOutGetVolume(void *hwo, unsigned int *pdwVolume)
{
    (void)hwo;
    if (pdwVolume == NULL)
        return 11; /* MMSYSERR_INVALPARAM */
    *pdwVolume = volume;
    return 0;
}

int waveOutSetVolume(void *hwo, unsigned int dwVolume)
{
    (void)hwo;
    volume = dwVolume;
    return 0;
}

int RegisterHotKey(void *hWnd, int id, unsigned int modifiers, unsigned int key)
{
    (void)hWnd; (void)id; (void)modifiers; (void)key;
    return 1;
}

int UnregisterFunc1(unsigned int modifiers, int keyID)
{
    (void)modifiers; (void)keyID;
    return 1;
}
