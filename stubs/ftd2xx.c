/*
 * Stand-in for FTDI's FTD2XX.DLL with the valve controller on its far side, for running
 * DalveLin where neither can be had. Only the calls the program makes are here, with the
 * argument types of src/D2XX_mod.vb. The device answers the one-letter protocol of
 * src/AVRcommand_mod.vb at once; it is not the real firmware.
 *
 * Settings, read from the environment at FT_Open:
 *   FTSTUB_EEPROM     file holding the device's EEPROM; read at open, written on each 'D'.
 *                     A missing file is an erased EEPROM (all 0xFF).
 *   FTSTUB_NO_DEVICE  when set, no device is present: FT_Open gives FT_DEVICE_NOT_FOUND and
 *                     every later call FT_INVALID_HANDLE.
 *   FTSTUB_TRACE      file to which each byte is added as a line: "W xx" sent by the program,
 *                     "R xx" answered by the device.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

enum { FT_OK, FT_INVALID_HANDLE, FT_DEVICE_NOT_FOUND };

#define HANDLE 1
#define EEPROM_SIZE 1024
#define CTS 0x10

/* identity reply: device number 258 low byte first, boot, software (4), data version (2) */
static const unsigned char ident[9] = { 0x02, 0x01, 3, 1, 0, 2, 5, 1, 2 };

static int opened, rts;
static const char *eeprom_file, *trace_file;
static unsigned char eeprom[EEPROM_SIZE], ram[EEPROM_SIZE];
static unsigned char reply[256];
static int reply_len;
static unsigned char command, payload[2];
static int payload_wanted, payload_len;
static unsigned address;

static void trace(char dir, unsigned char b)
{
    FILE *f;
    if (trace_file && (f = fopen(trace_file, "a"))) {
        fprintf(f, "%c %02X\n", dir, b);
        fclose(f);
    }
}

static void save_eeprom(void)
{
    FILE *f;
    if (eeprom_file && (f = fopen(eeprom_file, "wb"))) {
        fwrite(eeprom, 1, EEPROM_SIZE, f);
        fclose(f);
    }
}

/* bytes beyond what the device can hold unread are lost */
static void answer(const unsigned char *data, int n)
{
    if (reply_len + n > (int)sizeof reply)
        return;
    memcpy(reply + reply_len, data, n);
    reply_len += n;
}

/* a command letter: acknowledge it, send what it returns, and note the payload it takes */
static void start_command(unsigned char c)
{
    static const unsigned char ack = '=';
    command = c;
    payload_len = 0;
    switch (c) {
    case 'Q': case 'A': answer(&ack, 1); break;
    case 'i': answer(&ack, 1); answer(ident, 9); break;
    case 'a': answer(&ack, 1); payload_wanted = 2; break;
    case 'd': answer(&ack, 1); answer(&eeprom[address], 1); break;
    case 'm': answer(&ack, 1); answer(&ram[address], 1); break;
    case 'D': case 'M': case 'g': answer(&ack, 1); payload_wanted = 1; break;
    default: break; /* unknown letters go unanswered */
    }
}

static void end_command(void)
{
    switch (command) {
    case 'a': address = (payload[0] | payload[1] << 8) % EEPROM_SIZE; break;
    case 'D': eeprom[address] = payload[0]; save_eeprom(); break;
    case 'M': ram[address] = payload[0]; break;
    default: break; /* 'g': the command byte has no effect here */
    }
    payload_wanted = 0;
}

int FT_Open(int deviceNumber, int *pHandle)
{
    FILE *f;
    eeprom_file = getenv("FTSTUB_EEPROM");
    trace_file = getenv("FTSTUB_TRACE");
    opened = 0;
    if (getenv("FTSTUB_NO_DEVICE") || deviceNumber != 0)
        return FT_DEVICE_NOT_FOUND;
    memset(eeprom, 0xFF, EEPROM_SIZE);
    if (eeprom_file && (f = fopen(eeprom_file, "rb"))) {
        fread(eeprom, 1, EEPROM_SIZE, f);
        fclose(f);
    }
    reply_len = payload_wanted = 0;
    rts = 0;
    opened = 1;
    *pHandle = HANDLE;
    return FT_OK;
}

static int status(int ftHandle)
{
    return opened && ftHandle == HANDLE ? FT_OK : FT_INVALID_HANDLE;
}

int FT_Close(int ftHandle)
{
    int s = status(ftHandle);
    if (s == FT_OK)
        opened = 0;
    return s;
}

int FT_SetBaudRate(int ftHandle, int BaudRate) { return status(ftHandle); }

int FT_SetDataCharacteristics(int ftHandle, unsigned char WordLength, unsigned char StopBits,
                              unsigned char Parity)
{
    return status(ftHandle);
}

int FT_SetTimeouts(int ftHandle, int ReadTimeout, int WriteTimeout) { return status(ftHandle); }

int FT_SetRts(int ftHandle)
{
    if (status(ftHandle) == FT_OK)
        rts = 1;
    return status(ftHandle);
}

int FT_ClrRts(int ftHandle)
{
    if (status(ftHandle) == FT_OK)
        rts = 0;
    return status(ftHandle);
}

/* CTS follows RTS */
int FT_GetModemStatus(int ftHandle, long long *pModemStatus)
{
    *pModemStatus = rts ? CTS : 0;
    return status(ftHandle);
}

int FT_Write(int ftHandle, const unsigned char *lpBuffer, int nBufferSize, int *lpBytesWritten)
{
    int i;
    if (status(ftHandle) != FT_OK)
        return FT_INVALID_HANDLE;
    for (i = 0; i < nBufferSize; i++) {
        trace('W', lpBuffer[i]);
        if (payload_wanted) {
            payload[payload_len++] = lpBuffer[i];
            if (payload_len == payload_wanted)
                end_command();
        } else {
            start_command(lpBuffer[i]);
        }
    }
    *lpBytesWritten = nBufferSize;
    return FT_OK;
}

/* gives what is waiting, up to the count asked; 0 bytes when nothing is */
int FT_Read(int ftHandle, unsigned char *lpBuffer, int nBufferSize, int *lpBytesReturned)
{
    int i, n;
    if (status(ftHandle) != FT_OK)
        return FT_INVALID_HANDLE;
    n = nBufferSize < reply_len ? nBufferSize : reply_len;
    for (i = 0; i < n; i++)
        trace('R', reply[i]);
    memcpy(lpBuffer, reply, n);
    memmove(reply, reply + n, reply_len - n);
    reply_len -= n;
    *lpBytesReturned = n;
    return FT_OK;
}
