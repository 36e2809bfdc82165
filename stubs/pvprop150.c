/* Stand-in for the card driver pvprop150.dll, for machines without the video-capture card.
   It keeps the cards in memory: PV150_CARDS has one character a card, '1' for a card with
   a video signal on its input, '0' for one without; unset means "10". */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

static struct { int signal; int64_t data; } *cards;
static int count;

int PV_InitProperty(void)
{
    const char *s = getenv("PV150_CARDS");
    if (!s) s = "10";
    count = (int)strlen(s);
    cards = realloc(cards, (count + 1) * sizeof *cards);
    for (int i = 0; i < count; i++) { cards[i].signal = s[i] == '1'; cards[i].data = 0; }
    return count > 0;
}

void PV_UnInitProperty(void) { count = 0; }

int PV_GpioInitialize(int32_t dev, int64_t data)
{
    if (dev < 0 || dev >= count) return 0;
    cards[dev].data = data;
    return 1;
}

int PV_GpioSetData(int32_t dev, int64_t data) { return PV_GpioInitialize(dev, data); }

int PV_GpioGetData(int32_t dev, int64_t *data)
{
    if (dev < 0 || dev >= count) return 0;
    *data = cards[dev].data;
    return 1;
}

int PV_GetVideoSignal(int32_t dev, int *hasSignal)
{
    if (dev < 0 || dev >= count) return 0;
    *hasSignal = cards[dev].signal;
    return 1;
}
