/*
 * Stand-in for FTDI's D2XX driver (FTD2XX.DLL, libftd2xx.so) with one attached adapter; no
 * registry serves the driver and this machine has no board. It exports only the calls that
 * src/D2XX_Unit_NET.vb declares, with D2XX's signatures and status codes.
 *
 * Read at each call:
 *   FTD2XX_DEVICE  the attached adapter's description; unset: "FT232R USB UART"; empty: none.
 *   FTD2XX_LOG     a file that gets one line for each call that reaches the adapter.
 *   FTD2XX_STALL   1: the transmit queue never drains.
 * As a board in synchronous bit-bang mode does, each byte written comes back to be read.
 *
 * Build: gcc -shared -fPIC -o libftd2xx.so ftd2xx.c
 */
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef unsigned int DWORD;
typedef unsigned int FT_STATUS;
typedef void *FT_HANDLE;

#define FT_OK 0
#define FT_INVALID_HANDLE 1
#define FT_DEVICE_NOT_FOUND 2
#define FT_INVALID_PARAMETER 6
#define FT_LIST_NUMBER_ONLY 0x80000000u
#define FT_OPEN_BY_DESCRIPTION 2
#define FT_PURGE_RX 1
#define FT_PURGE_TX 2

static struct {
    int open;
    unsigned char rx[65536];
    DWORD rx_count, tx_count;
} adapter;

static const char *description(void)
{
    const char *d = getenv("FTD2XX_DEVICE");
    return d ? d : "FT232R USB UART";
}

static void log_line(const char *format, ...)
{
    const char *path = getenv("FTD2XX_LOG");
    FILE *f;
    va_list args;
    if (!path || !*path || !(f = fopen(path, "a")))
        return;
    va_start(args, format);
    vfprintf(f, format, args);
    va_end(args);
    fclose(f);
}

#define CHECK_HANDLE(h) if ((h) != (FT_HANDLE)&adapter || !adapter.open) return FT_INVALID_HANDLE

FT_STATUS FT_ListDevices(void *pArg1, void *pArg2, DWORD Flags)
{
    (void)pArg2;
    if (!(Flags & FT_LIST_NUMBER_ONLY))
        return FT_INVALID_PARAMETER;
    *(DWORD *)pArg1 = *description() ? 1 : 0;
    return FT_OK;
}

FT_STATUS FT_OpenEx(void *pArg1, DWORD Flags, FT_HANDLE *pHandle)
{
    const char *d = description();
    if (Flags != FT_OPEN_BY_DESCRIPTION || !*d || strcmp((const char *)pArg1, d) != 0)
        return FT_DEVICE_NOT_FOUND;
    adapter.open = 1;
    adapter.rx_count = adapter.tx_count = 0;
    *pHandle = &adapter;
    log_line("open %s\n", d);
    return FT_OK;
}

FT_STATUS FT_Close(FT_HANDLE ftHandle)
{
    CHECK_HANDLE(ftHandle);
    adapter.open = 0;
    log_line("close\n");
    return FT_OK;
}

FT_STATUS FT_Purge(FT_HANDLE ftHandle, DWORD Mask)
{
    CHECK_HANDLE(ftHandle);
    if (Mask & FT_PURGE_RX)
        adapter.rx_count = 0;
    if (Mask & FT_PURGE_TX)
        adapter.tx_count = 0;
    log_line("purge %02X\n", Mask);
    return FT_OK;
}

FT_STATUS FT_GetStatus(FT_HANDLE ftHandle, DWORD *RxBytes, DWORD *TxBytes, DWORD *EventDWord)
{
    CHECK_HANDLE(ftHandle);
    *RxBytes = adapter.rx_count;
    *TxBytes = adapter.tx_count;
    *EventDWord = 0;
    return FT_OK;
}

static FT_STATUS set_rts(FT_HANDLE ftHandle, int level)
{
    CHECK_HANDLE(ftHandle);
    log_line("rts %d\n", level);
    return FT_OK;
}

FT_STATUS FT_SetRts(FT_HANDLE ftHandle) { return set_rts(ftHandle, 1); }

FT_STATUS FT_ClrRts(FT_HANDLE ftHandle) { return set_rts(ftHandle, 0); }

FT_STATUS FT_Write(FT_HANDLE ftHandle, void *lpBuffer, DWORD dwBytesToWrite, DWORD *lpBytesWritten)
{
    const unsigned char *bytes = lpBuffer;
    const char *stall = getenv("FTD2XX_STALL");
    static char line[3 * 65536 + 8];
    DWORD i, n = sprintf(line, "write");
    CHECK_HANDLE(ftHandle);
    if (dwBytesToWrite > sizeof adapter.rx - adapter.rx_count)
        return FT_INVALID_PARAMETER;
    for (i = 0; i < dwBytesToWrite; i++)
        n += sprintf(line + n, " %02X", bytes[i]);
    memcpy(adapter.rx + adapter.rx_count, bytes, dwBytesToWrite);
    adapter.rx_count += dwBytesToWrite;
    adapter.tx_count = (stall && strcmp(stall, "1") == 0) ? adapter.tx_count + dwBytesToWrite : 0;
    *lpBytesWritten = dwBytesToWrite;
    log_line("%s\n", line);
    return FT_OK;
}

FT_STATUS FT_Read(FT_HANDLE ftHandle, void *lpBuffer, DWORD dwBytesToRead, DWORD *lpBytesReturned)
{
    DWORD n;
    CHECK_HANDLE(ftHandle);
    n = dwBytesToRead < adapter.rx_count ? dwBytesToRead : adapter.rx_count;
    memcpy(lpBuffer, adapter.rx, n);
    memmove(adapter.rx, adapter.rx + n, adapter.rx_count - n);
    adapter.rx_count -= n;
    *lpBytesReturned = n;
    return FT_OK;
}

FT_STATUS FT_SetBitMode(FT_HANDLE ftHandle, unsigned char ucMask, unsigned char ucEnable)
{
    CHECK_HANDLE(ftHandle);
    log_line("bitmode %02X %02X\n", ucMask, ucEnable);
    return FT_OK;
}
