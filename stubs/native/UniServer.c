/* Stand-in for UniServer.dll, the driver of a Bluetooth serial label printer. The printer is a
   file named after its MAC address in the folder $DRABEZO_PRINTER_DIR (default: the current
   folder); what the printer would get is appended to it. A printer whose file can't be opened
   gives a zero handle. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>

typedef struct port {
    struct port *next;
    uint32_t number;
    char mac[64];
} port;

static port *ports;
static uint32_t next_number = 8;

void *uniLoadBTPort(const char *mac, uint32_t number)
{
    port *p = calloc(1, sizeof *p);
    if (!p)
        return NULL;
    strncpy(p->mac, mac, sizeof p->mac - 1);
    p->number = number;
    p->next = ports;
    ports = p;
    return p;
}

void *uniLoadBTPort2(const char *mac, uint32_t *number)
{
    *number = next_number++;
    return uniLoadBTPort(mac, *number);
}

uint32_t uniUnloadBTPort(void *handle)
{
    port **pp;
    for (pp = &ports; *pp; pp = &(*pp)->next)
        if (*pp == handle) {
            *pp = ((port *)handle)->next;
            free(handle);
            return 0;
        }
    return 1;
}

void *uniOpenComport(uint32_t number, uint32_t baud)
{
    const char *dir = getenv("DRABEZO_PRINTER_DIR");
    char path[4096];
    port *p;
    (void)baud;
    for (p = ports; p; p = p->next)
        if (p->number == number)
            break;
    if (!p)
        return NULL;
    snprintf(path, sizeof path, "%s/%s", dir && *dir ? dir : ".", p->mac);
    return fopen(path, "ab");
}

uint32_t uniCloseComport(void *handle)
{
    return fclose(handle) == 0 ? 0 : 1;
}

uint32_t uniComSend(void *handle, const unsigned char *buffer, uint32_t length)
{
    if (fwrite(buffer, 1, length, handle) != length || fflush(handle) != 0)
        return 1;
    return 0;
}
