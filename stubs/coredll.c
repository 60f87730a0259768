/* Stand-in for the phone's coredll.dll: the six calls the programs declare. Each prints one
   line to stderr saying what the phone was asked, so that a run shows it. */
#include <stdio.h>

#define LED_COUNT 2

struct NLED_COUNT_INFO { int cLeds; };
struct NLED_SETTINGS_INFO { int LedNum, OffOnBlink, TotalCycleTime, OnTime, OffTime, MetaCycleOn, MetaCycleOff; };

int NLedGetDeviceInfo(int nID, void *pOutput)
{
    if (nID != 0 || pOutput == NULL) return 0;
    ((struct NLED_COUNT_INFO *)pOutput)->cLeds = LED_COUNT;
    fprintf(stderr, "coredll: NLedGetDeviceInfo count=%d\n", LED_COUNT);
    return 1;
}

int NLedSetDevice(int nID, void *pInput)
{
    static const char *states[] = { "off", "on", "blink" };
    struct NLED_SETTINGS_INFO *s = pInput;
    if (nID != 2 || s == NULL || s->LedNum < 0 || s->LedNum >= LED_COUNT) return 0;
    fprintf(stderr, "coredll: NLedSetDevice led=%d %s\n", s->LedNum,
            s->OffOnBlink >= 0 && s->OffOnBlink <= 2 ? states[s->OffOnBlink] : "?");
    return 1;
}

void SystemIdleTimerReset(void)
{
    fprintf(stderr, "coredll: SystemIdleTimerReset\n");
}

void *GetDC(void *hwnd)
{
    fprintf(stderr, "coredll: GetDC(%p)\n", hwnd);
    return (void *)1;
}

int ReleaseDC(void *hwnd, void *hdc)
{
    fprintf(stderr, "coredll: ReleaseDC(%p, %p)\n", hwnd, hdc);
    return hdc == (void *)1;
}

/* SETPOWERMANAGEMENT (0x1803) takes VIDEO_POWER_MANAGEMENT: Length, DPMSVersion, PowerState. */
int ExtEscape(void *hdc, int nEscape, int cbInput, const unsigned char *in, int cbOutput, void *out)
{
    static const char *power[] = { "?", "on", "standby", "suspend", "off" };
    int state;
    if (nEscape != 0x1803 || cbInput < 12 || in == NULL) return -1;
    state = in[8] | in[9] << 8 | in[10] << 16 | in[11] << 24;
    fprintf(stderr, "coredll: ExtEscape SETPOWERMANAGEMENT display power %d (%s)\n", state,
            state >= 1 && state <= 4 ? power[state] : "?");
    return 1;
}
