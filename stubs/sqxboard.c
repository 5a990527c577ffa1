/* Stand-in for the FTDI drivers (ftd2xx and LibFT4222) and the SQX test board behind them: no FT4222
 * board can be had on these machines. Built twice, as libftd2xx.so and libLibFT4222.so, beside
 * SolreTro.exe; it exports only the six functions that D2XX_Unit_NET declares and simulates the
 * board's I2C bus from the text file named by the environment variable SQX_BOARD.
 *
 * Board file: one line per run of bytes, "device page offset byte byte ...", all in hex, '#' starting
 * a comment. page matters only for offsets of 80 and above on devices 50 and 51, which show the page
 * last written to their register 7F there. The expander at 38 reads back in register 0 its output
 * latch (register 1) where register 3 marks an output, and the file's register-0 levels elsewhere. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define FT_OK 0
#define FT_DEVICE_NOT_FOUND 2
#define FT_IO_ERROR 4

static uint8_t present[128];
static uint8_t memory[128][256][256];
static uint8_t pointer[128];

static uint8_t *slot(int device, int page, uint8_t offset) {
    if ((device != 0x50 && device != 0x51) || offset < 0x80) page = 0;
    return &memory[device][page & 0xFF][offset];
}

static uint8_t *cell(int device, uint8_t offset) {
    return slot(device, memory[device][0][0x7F], offset);
}

static FILE *open_board(void) {
    const char *path = getenv("SQX_BOARD");
    return path ? fopen(path, "r") : NULL;
}

/* The bus as the board file sets it out; the expander's pins start as inputs. */
static void load_board(void) {
    char line[1024];
    FILE *file = open_board();
    memset(present, 0, sizeof present);
    memset(memory, 0, sizeof memory);
    memset(pointer, 0, sizeof pointer);
    memory[0x38][0][3] = 0xFF;
    if (!file) return;
    while (fgets(line, sizeof line, file)) {
        unsigned device, page, offset, value;
        int used;
        char *p = line, *comment = strchr(line, '#');
        if (comment) *comment = 0;
        if (sscanf(p, "%x %x %x%n", &device, &page, &offset, &used) < 3 || device > 0x7F) continue;
        present[device] = 1;
        for (p += used; sscanf(p, "%x%n", &value, &used) == 1; p += used)
            *slot(device, page, offset++) = value;
    }
    fclose(file);
}

uint32_t FT_OpenByIndex(uint32_t index, int32_t *handle) {
    FILE *file = open_board();
    if (!file) return FT_DEVICE_NOT_FOUND;
    fclose(file);
    if (index != 0) return FT_DEVICE_NOT_FOUND;
    *handle = 1;
    return FT_OK;
}

uint32_t FT_Close(int32_t handle) {
    return FT_OK;
}

int FT4222_I2CMaster_Init(int32_t handle, uint32_t kbps) {
    load_board();
    return FT_OK;
}

int FT4222_UnInitialize(int32_t handle) {
    return FT_OK;
}

/* The first byte sets the register pointer; each further byte is stored there, the pointer moving on. */
int FT4222_I2CMaster_Write(int32_t handle, uint16_t address, uint8_t *buffer, uint16_t size, uint16_t *sent) {
    *sent = 0;
    if (address > 0x7F || !present[address]) return FT_IO_ERROR;
    if (size > 0) pointer[address] = buffer[0];
    for (int i = 1; i < size; i++) *cell(address, pointer[address]++) = buffer[i];
    *sent = size;
    return FT_OK;
}

int FT4222_I2CMaster_Read(int32_t handle, uint16_t address, uint8_t *buffer, uint16_t size, uint16_t *received) {
    *received = 0;
    if (address > 0x7F || !present[address]) return FT_IO_ERROR;
    for (int i = 0; i < size; i++) {
        uint8_t offset = pointer[address]++;
        uint8_t direction = memory[0x38][0][3];
        if (address == 0x38 && offset == 0)
            buffer[i] = (memory[0x38][0][1] & ~direction) | (memory[0x38][0][0] & direction);
        else
            buffer[i] = *cell(address, offset);
    }
    *received = size;
    return FT_OK;
}
