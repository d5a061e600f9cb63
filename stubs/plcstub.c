/* Stand-in for the two PLC communication drivers (easyCOM for the Moeller easy
 * PLCs, ComDrvS7 for the Simatic S7), which are hardware drivers that cannot be
 * had here. The VB modules easyCOM.vb and ComDrvS7_Declare_VB2008.vb declare
 * these functions. Behind them is one PLC in memory, not a network link:
 * - a link opens only to this machine ("127.0.0.1", "localhost", or "::1", which
 *   is what "localhost" resolves to); any other address and every serial or
 *   Simatic NET port fails as an unreachable PLC would, and nothing is sent;
 * - every accepted address names this machine, so all handles share the one PLC
 *   and a value written through one handle reads back through any other;
 * - S7: data blocks (area 68) in the PLC's big-endian byte order;
 *   Moeller: merker bytes MB1..MB96 (object 17) and merker bits M1..M96 (object 4).
 * Return values follow the callers: easyCOM gives 0 for success, ComDrvS7 gives
 * 1 (and error 0) for success. */
#include <string.h>

#define NR_OF_HANDLES 16
#define NR_OF_DBS 16
#define DB_SIZE 512
#define NR_OF_MERKERBYTES 96
#define NR_OF_MERKERBITS 96
#define AREA_DB 68
#define OBJ_MERKERBITS 4
#define OBJ_MERKERBYTES 17

/* error codes */
#define ERR_UNREACHABLE 1
#define ERR_HANDLE 2
#define ERR_ADDRESS 3

static struct {
    unsigned char db[NR_OF_DBS][DB_SIZE];
    unsigned char merkerbytes[NR_OF_MERKERBYTES + 1]; /* index = byte number, 0 unused */
    unsigned char merkerbits[NR_OF_MERKERBITS / 8];   /* bit 0 of byte 0 is M1 */
} plc;

static struct {
    int open;
    int connected;
} handles[NR_OF_HANDLES + 1]; /* handle 0 is never given out */

static int is_this_machine(const char *address)
{
    return address != NULL && (strcmp(address, "127.0.0.1") == 0 ||
                               strcmp(address, "localhost") == 0 || strcmp(address, "::1") == 0);
}

static int open_handle(int *handle, const char *address)
{
    if (!is_this_machine(address))
        return ERR_UNREACHABLE;
    for (int h = 1; h <= NR_OF_HANDLES; h++) {
        if (!handles[h].open) {
            handles[h].open = 1;
            handles[h].connected = 0;
            *handle = h;
            return 0;
        }
    }
    return ERR_HANDLE;
}

static int valid_handle(int handle)
{
    return handle >= 1 && handle <= NR_OF_HANDLES && handles[handle].open;
}

static int close_handle(int handle)
{
    if (!valid_handle(handle))
        return ERR_HANDLE;
    handles[handle].open = 0;
    handles[handle].connected = 0;
    return 0;
}

/* The byte range of a data block, or NULL when it lies outside. */
static unsigned char *db_range(int area, int dbnr, int offset, int count)
{
    if (area != AREA_DB || dbnr < 0 || dbnr >= NR_OF_DBS || offset < 0 || count < 0 ||
        offset + count > DB_SIZE)
        return NULL;
    return &plc.db[dbnr][offset];
}

/* ---------------------------------------------------------------- easyCOM */

int MC_Set_UserWaitingTime(int time)
{
    (void)time;
    return 0;
}

int MC_Open_EthernetPort(int *handle, const char *ip, int port, int baudrate, int wait)
{
    (void)port;
    (void)baudrate;
    (void)wait;
    return open_handle(handle, ip);
}

int MC_Open_ComPort(int *handle, int port, int baudrate)
{
    (void)handle;
    (void)port;
    (void)baudrate;
    return ERR_UNREACHABLE;
}

int MC_Close_EthernetPort(int handle)
{
    return close_handle(handle);
}

int MC_Close_ComPort(int handle)
{
    return close_handle(handle);
}

/* Object 17: index is the first merker byte number, length counts bytes.
 * Object 4: on reading, index and length count bytes of the bit image (byte 0
 * holds M1..M8); on writing, index is the merker number and buffer[0] its value. */
int MC_Read_Object_Value(int handle, int netid, int object, int index, int length,
                         unsigned char *buffer)
{
    (void)netid;
    if (!valid_handle(handle))
        return ERR_HANDLE;
    if (object == OBJ_MERKERBYTES && index >= 1 && length >= 0 &&
        index + length - 1 <= NR_OF_MERKERBYTES) {
        memcpy(buffer, &plc.merkerbytes[index], length);
        return 0;
    }
    if (object == OBJ_MERKERBITS && index >= 0 && length >= 0 &&
        index + length <= NR_OF_MERKERBITS / 8) {
        memcpy(buffer, &plc.merkerbits[index], length);
        return 0;
    }
    return ERR_ADDRESS;
}

int MC_Write_Object_Value(int handle, int netid, int object, int index, int length,
                          unsigned char *buffer)
{
    (void)netid;
    if (!valid_handle(handle))
        return ERR_HANDLE;
    if (object == OBJ_MERKERBYTES && index >= 1 && length >= 0 &&
        index + length - 1 <= NR_OF_MERKERBYTES) {
        memcpy(&plc.merkerbytes[index], buffer, length);
        return 0;
    }
    if (object == OBJ_MERKERBITS && index >= 1 && index <= NR_OF_MERKERBITS && length == 1) {
        unsigned char mask = (unsigned char)(1 << ((index - 1) % 8));
        if (buffer[0])
            plc.merkerbits[(index - 1) / 8] |= mask;
        else
            plc.merkerbits[(index - 1) / 8] &= (unsigned char)~mask;
        return 0;
    }
    return ERR_ADDRESS;
}

/* --------------------------------------------------------------- ComDrvS7 */

static int s7_open(int *handle, const char *server, unsigned short *err)
{
    *err = (unsigned short)open_handle(handle, server);
    return *err == 0;
}

void MPI6_ActivateComDrvS7(const char *licensee, const char *serial, const char *key)
{
    (void)licensee;
    (void)serial;
    (void)key;
}

int MPI6_OpenTcpIp(int *handle, const char *server, int slot, unsigned short *err)
{
    (void)slot;
    return s7_open(handle, server, err);
}

int MPI6_OpenTcpIp_S71200(int *handle, const char *server, unsigned short *err)
{
    return s7_open(handle, server, err);
}

int MPI6_Open_SimaticNet(int *handle, unsigned short *err)
{
    (void)handle;
    *err = ERR_UNREACHABLE;
    return 0;
}

int MPI6_Open_NetLinkPro_TCP_SelectBaud(int *handle, const char *server, unsigned char slot,
                                        unsigned char highest, short profibus,
                                        unsigned short baudcode, unsigned short *err)
{
    (void)slot;
    (void)highest;
    (void)profibus;
    (void)baudcode;
    return s7_open(handle, server, err);
}

int MPI6_Open_NetLinkPro_TCP_AutoBaud(int *handle, const char *server, unsigned char slot,
                                      unsigned char highest, unsigned short *err)
{
    (void)slot;
    (void)highest;
    return s7_open(handle, server, err);
}

int MPI6_ConnectToPLC(int *handle, unsigned char mpiaddr, unsigned short *err)
{
    (void)mpiaddr;
    if (!valid_handle(*handle)) {
        *err = ERR_HANDLE;
        return 0;
    }
    handles[*handle].connected = 1;
    *err = 0;
    return 1;
}

int MPI6_CloseCommunication(int *handle, unsigned short *err)
{
    *err = (unsigned short)close_handle(*handle);
    *handle = 0;
    return *err == 0;
}

int MPI6_ReadByte(int handle, int area, int offset, unsigned char *buffer, int count, int dbnr,
                  unsigned short *err)
{
    unsigned char *mem = db_range(area, dbnr, offset, count);
    if (!valid_handle(handle) || !handles[handle].connected)
        *err = ERR_HANDLE;
    else if (mem == NULL)
        *err = ERR_ADDRESS;
    else {
        memcpy(buffer, mem, count);
        *err = 0;
    }
    return *err == 0;
}

/* The last argument receives the number of bytes written. */
int MPI6_WriteWord(int handle, unsigned char area, int offset, unsigned short *buffer, int count,
                   int dbnr, unsigned short *written)
{
    unsigned char *mem = db_range(area, dbnr, offset, count * 2);
    *written = 0;
    if (!valid_handle(handle) || !handles[handle].connected || mem == NULL)
        return 0;
    for (int i = 0; i < count; i++) {
        mem[2 * i] = (unsigned char)(buffer[i] >> 8);
        mem[2 * i + 1] = (unsigned char)buffer[i];
    }
    *written = (unsigned short)(count * 2);
    return 1;
}

int MPI6_WriteByte(int handle, unsigned char area, int offset, unsigned char *buffer, int count,
                   int dbnr, unsigned short *written)
{
    unsigned char *mem = db_range(area, dbnr, offset, count);
    *written = 0;
    if (!valid_handle(handle) || !handles[handle].connected || mem == NULL)
        return 0;
    memcpy(mem, buffer, count);
    *written = (unsigned short)count;
    return 1;
}

void MPI_A_IntFromByteBuffer(short *value, const unsigned char *buffer)
{
    *value = (short)((buffer[0] << 8) | buffer[1]);
}

void MPI_A_RealFromByteBuffer(float *value, const unsigned char *buffer)
{
    unsigned int bits = ((unsigned int)buffer[0] << 24) | ((unsigned int)buffer[1] << 16) |
                        ((unsigned int)buffer[2] << 8) | buffer[3];
    memcpy(value, &bits, sizeof *value);
}
