/* Stand-in for the relay board that the relay driver (002_My/src/Script.vb) drives.
   It maps the same slots file as the MemoryMappedFiles module (JalvaRia_Slots in the temp folder,
   1000 floats) and acts as a 32-bit shift register: on each rising edge of Clock (slot 3) it shifts
   in Data (slot 2); on each rising edge of Store (slot 1) it latches the register and prints the
   relays that are on, for example "relays on: 1 3 5" or "relays on: none". Relay 1's bit is
   shifted in last. A slot counts as high from 500 on (the driver writes 0 and 1000). */
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/mman.h>
#include <unistd.h>

#define NUM_RELAYS 32
#define SLOT_STORE 1
#define SLOT_DATA 2
#define SLOT_CLOCK 3

int main(void)
{
    const char *tmp = getenv("TMPDIR");
    char path[4096];
    snprintf(path, sizeof path, "%s/JalvaRia_Slots", tmp && *tmp ? tmp : "/tmp");
    int fd = open(path, O_RDWR | O_CREAT, 0666);
    if (fd < 0 || ftruncate(fd, 1000 * sizeof(float)) != 0) { perror(path); return 1; }
    volatile float *slots = mmap(NULL, 1000 * sizeof(float), PROT_READ | PROT_WRITE, MAP_SHARED, fd, 0);
    if (slots == MAP_FAILED) { perror("mmap"); return 1; }

    int reg[NUM_RELAYS] = {0};
    int clock = slots[SLOT_CLOCK] >= 500, store = slots[SLOT_STORE] >= 500;
    printf("relay board: watching %s\n", path);
    fflush(stdout);
    for (;;) {
        int c = slots[SLOT_CLOCK] >= 500, s = slots[SLOT_STORE] >= 500;
        if (c && !clock) {
            for (int i = NUM_RELAYS - 1; i > 0; i--) reg[i] = reg[i - 1];
            reg[0] = slots[SLOT_DATA] >= 500;
        }
        if (s && !store) {
            int any = 0;
            printf("relays on:");
            for (int i = 0; i < NUM_RELAYS; i++)
                if (reg[i]) { printf(" %d", i + 1); any = 1; }
            printf(any ? "\n" : " none\n");
            fflush(stdout);
        }
        clock = c;
        store = s;
        usleep(200);
    }
}
