/*
 * STAND-IN for the I-87124 DeviceNet master card, its driver DLL and the DeviceNet bus behind it.
 * The card is not here, so this plain replacement lets the two I87124SDK libraries and the demo
 * run. One source, built twice: I87124_eVC.dll for I87124_DotNET and I87124_VCPP.dll for
 * I87124_CSharp_CE6 (ELF shared objects, found through LD_LIBRARY_PATH or beside the assembly).
 *
 * ActiveModule reads the bus file named by the environment variable I87124_BUS (bus.txt beside
 * this file is a sample) and starts every card afresh from it; the state then lives in memory
 * until the process ends. Searches, attribute requests and explicit messages are answered at once.
 * A stand-in slave answers its inputs with the outputs it last received, padded with zeros.
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* Both builds can be loaded into one process: calls from one export to another stay in this copy. */
#pragma GCC visibility push(protected)

#define STUB_DLL_VERSION 0x100

/* Error codes of this stand-in: all from 1000 up, never 1055 (the demo reads that as "still searching"). */
#define ERR_NOT_ACTIVE          1000 /* before ActiveModule or after CloseModule */
#define ERR_BUS_FILE            1001 /* I87124_BUS unset, unreadable or malformed */
#define ERR_NO_CARD             1002 /* no card in that slot */
#define ERR_OUT_OF_RANGE        1003 /* MAC ID, baud rate, connection type or length */
#define ERR_NOT_IN_SCANLIST     1004 /* device or connection */
#define ERR_ALREADY_IN_SCANLIST 1005
#define ERR_DEVICE_STOPPED      1006
#define ERR_DEVICE_OFFLINE      1007 /* the slave is not on the bus */
#define ERR_NO_REQUEST          1008 /* nothing searched or requested */
#define ERR_NO_ATTRIBUTE        1009 /* attribute never set */
#define ERR_BAD_SERVICE         1010 /* explicit service other than 0x0E and 0x10 */

/* GetMasterStatus bits */
#define MASTER_RUNNING     1 /* a device is started */
#define MASTER_SLAVE_ERROR 2 /* a started device is not on the bus */

#define SLOTS 8
#define MACS 64
#define CONTYPES 5 /* 0 Explicit, 1 Poll, 2 Strobe, 3 COS, 4 Cyclic */
#define MAX_IO 256
#define MAX_ATTRS 16
#define MAX_DATA 64

enum { REQ_SET_ATTR, REQ_GET_ATTR, REQ_MSG, REQS };

typedef struct { int used; uint8_t cls, inst, id; uint16_t len; uint8_t data[MAX_DATA]; } attribute_t;

/* A slave on the card's bus, as the bus file describes it, with its attribute store. */
typedef struct {
    int on_bus, has[CONTYPES];
    uint16_t in_len[CONTYPES], out_len[CONTYPES];
    attribute_t attrs[MAX_ATTRS];
} slave_t;

typedef struct { int added; uint16_t in_len, out_len, epr, written; uint8_t out[MAX_IO]; } connection_t;

/* A scan-list entry: connection 0 is the explicit one that AddDevice makes. */
typedef struct { int added, started; connection_t con[CONTYPES]; } device_t;

typedef struct { int sent; uint32_t result; uint16_t len; uint8_t data[MAX_DATA]; } request_t;

typedef struct {
    int present, searched, found[MACS];
    uint32_t firmware;
    uint8_t master_id, baud;
    slave_t slave[MACS];
    device_t dev[MACS];
    request_t req[MACS][REQS];
} card_t;

static int active;
static card_t cards[SLOTS];

static uint32_t check(uint8_t slot, unsigned mac)
{
    if (!active) return ERR_NOT_ACTIVE;
    if (slot >= SLOTS || !cards[slot].present) return ERR_NO_CARD;
    return mac < MACS ? 0 : ERR_OUT_OF_RANGE;
}

static connection_t *connection(card_t *c, uint8_t mac, uint8_t type)
{
    return type < CONTYPES && c->dev[mac].added && c->dev[mac].con[type].added ? &c->dev[mac].con[type] : NULL;
}

/* The scan list's connection of that type for a device, as every I/O call needs it. */
static uint32_t io_connection(uint8_t slot, uint8_t mac, uint8_t type, connection_t **k)
{
    uint32_t err = check(slot, mac);
    if (err) return err;
    *k = connection(&cards[slot], mac, type);
    return *k ? 0 : ERR_NOT_IN_SCANLIST;
}

/* Copies the connections of one device (mac >= 0) or of the whole scan list into the lists. */
static uint16_t list_connections(card_t *c, int mac, uint8_t *macs, uint8_t *types, uint16_t *in, uint16_t *out, uint16_t *epr)
{
    uint16_t n = 0;
    for (int m = 0; m < MACS; m++)
        for (int t = 0; t < CONTYPES; t++) {
            connection_t *k = (mac < 0 || m == mac) ? connection(c, m, t) : NULL;
            if (!k) continue;
            if (macs) macs[n] = m;
            types[n] = t; in[n] = k->in_len; out[n] = k->out_len; epr[n] = k->epr;
            n++;
        }
    return n;
}

static attribute_t *find_attribute(slave_t *s, uint8_t cls, uint8_t inst, uint8_t id, int create)
{
    attribute_t *free_one = NULL;
    for (int i = 0; i < MAX_ATTRS; i++) {
        attribute_t *a = &s->attrs[i];
        if (a->used && a->cls == cls && a->inst == inst && a->id == id) return a;
        if (!a->used && !free_one) free_one = a;
    }
    if (!create || !free_one) return NULL;
    free_one->used = 1; free_one->cls = cls; free_one->inst = inst; free_one->id = id;
    return free_one;
}

static uint32_t write_attribute(slave_t *s, uint8_t cls, uint8_t inst, uint8_t id, uint16_t len, const uint8_t *data)
{
    if (!s->on_bus) return ERR_DEVICE_OFFLINE;
    attribute_t *a = len <= MAX_DATA ? find_attribute(s, cls, inst, id, 1) : NULL;
    if (!a) return ERR_OUT_OF_RANGE;
    a->len = len;
    memcpy(a->data, data, len);
    return 0;
}

static uint32_t read_attribute(slave_t *s, uint8_t cls, uint8_t inst, uint8_t id, request_t *r)
{
    if (!s->on_bus) return ERR_DEVICE_OFFLINE;
    attribute_t *a = find_attribute(s, cls, inst, id, 0);
    if (!a) return ERR_NO_ATTRIBUTE;
    r->len = a->len;
    memcpy(r->data, a->data, a->len);
    return 0;
}

static request_t *new_request(card_t *c, uint8_t mac, int kind)
{
    request_t *r = &c->req[mac][kind];
    memset(r, 0, sizeof *r);
    r->sent = 1;
    return r;
}

static uint32_t answer(uint8_t slot, uint8_t mac, int kind, uint16_t *len, uint8_t *data)
{
    uint32_t err = check(slot, mac);
    if (err) return err;
    request_t *r = &cards[slot].req[mac][kind];
    if (!r->sent) return ERR_NO_REQUEST;
    if (r->result || !len) return r->result;
    *len = r->len;
    memcpy(data, r->data, r->len);
    return 0;
}

static uint32_t run(uint8_t slot, int mac, int on) /* mac < 0: every device in the scan list */
{
    uint32_t err = check(slot, mac < 0 ? 0 : mac);
    if (err) return err;
    card_t *c = &cards[slot];
    if (mac >= 0 && !c->dev[mac].added) return ERR_NOT_IN_SCANLIST;
    for (int m = 0; m < MACS; m++)
        if ((mac < 0 || m == mac) && c->dev[m].added) c->dev[m].started = on;
    return 0;
}

void *I87124_GetBackplaneHandle(void) { return cards; }

uint32_t I87124_GetDLLVersion(void) { return STUB_DLL_VERSION; }

/* Bus file lines: "card SLOT FIRMWARE_HEX", then the slaves on its bus as
   "slave MACID TYPE INPUT_LEN OUTPUT_LEN", one line a connection; '#' starts a comment. */
uint32_t I87124_ActiveModule(void)
{
    const char *path = getenv("I87124_BUS");
    FILE *f = path ? fopen(path, "r") : NULL;
    char line[256];
    card_t *c = NULL;
    unsigned a, b, in, out;
    int ok = f != NULL;

    memset(cards, 0, sizeof cards);
    active = 0;
    while (ok && fgets(line, sizeof line, f)) {
        char *s = line + strspn(line, " \t\r\n");
        if (!*s || *s == '#') continue;
        if (sscanf(s, "card %u %x", &a, &b) == 2 && a < SLOTS) {
            c = &cards[a];
            c->present = 1;
            c->firmware = b;
        } else if (sscanf(s, "slave %u %u %u %u", &a, &b, &in, &out) == 4 && c && a < MACS && b < CONTYPES
                   && in <= MAX_IO && out <= MAX_IO) {
            slave_t *sl = &c->slave[a];
            sl->on_bus = sl->has[b] = 1;
            sl->in_len[b] = in;
            sl->out_len[b] = out;
        } else ok = 0;
    }
    if (f) fclose(f);
    if (!ok) return ERR_BUS_FILE;
    active = 1;
    return 0;
}

uint32_t I87124_CloseModule(void)
{
    if (!active) return ERR_NOT_ACTIVE;
    active = 0;
    return 0;
}

uint32_t I87124_TotalI87124Module(uint8_t *TotalModules, uint8_t *SlotNoList)
{
    if (!active) return ERR_NOT_ACTIVE;
    *TotalModules = 0;
    for (int s = 0; s < SLOTS; s++)
        if (cards[s].present) SlotNoList[(*TotalModules)++] = s;
    return 0;
}

uint32_t I87124_GetFirmwareVersion(uint8_t cSlot)
{
    uint32_t err = check(cSlot, 0);
    return err ? err : cards[cSlot].firmware;
}

/* Back to power-up: devices stopped, search and requests gone; settings and scan list kept. */
uint32_t I87124_ResetFirmware(uint8_t cSlot)
{
    uint32_t err = check(cSlot, 0);
    if (err) return err;
    card_t *c = &cards[cSlot];
    run(cSlot, -1, 0);
    c->searched = 0;
    memset(c->found, 0, sizeof c->found);
    memset(c->req, 0, sizeof c->req);
    return 0;
}

uint32_t I87124_GetMasterMACID(uint8_t cSlot)
{
    uint32_t err = check(cSlot, 0);
    return err ? err : cards[cSlot].master_id;
}

uint32_t I87124_SetMasterMACID(uint8_t cSlot, uint8_t MasterMACID)
{
    uint32_t err = check(cSlot, MasterMACID);
    if (!err) cards[cSlot].master_id = MasterMACID;
    return err;
}

uint32_t I87124_GetBaudRate(uint8_t cSlot)
{
    uint32_t err = check(cSlot, 0);
    return err ? err : cards[cSlot].baud;
}

uint32_t I87124_SetBaudRate(uint8_t cSlot, uint8_t BaudRate) /* 0 125k, 1 250k, 2 500k */
{
    uint32_t err = check(cSlot, 0);
    if (err) return err;
    if (BaudRate > 2) return ERR_OUT_OF_RANGE;
    cards[cSlot].baud = BaudRate;
    return 0;
}

uint32_t I87124_GetMasterStatus(uint8_t cSlot)
{
    uint32_t status = check(cSlot, 0);
    if (status) return status;
    for (int m = 0; m < MACS; m++)
        if (cards[cSlot].dev[m].started)
            status |= MASTER_RUNNING | (cards[cSlot].slave[m].on_bus ? 0 : MASTER_SLAVE_ERROR);
    return status;
}

uint32_t I87124_GetSlaveStatus(uint8_t cSlot, uint8_t DesMACID)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    card_t *c = &cards[cSlot];
    if (!c->dev[DesMACID].added) return ERR_NOT_IN_SCANLIST;
    if (!c->dev[DesMACID].started) return ERR_DEVICE_STOPPED;
    return c->slave[DesMACID].on_bus ? 0 : ERR_DEVICE_OFFLINE;
}

uint32_t I87124_StartDevice(uint8_t cSlot, uint8_t DesMACID) { return run(cSlot, DesMACID, 1); }

uint32_t I87124_StopDevice(uint8_t cSlot, uint8_t DesMACID) { return run(cSlot, DesMACID, 0); }

uint32_t I87124_StartAllDevice(uint8_t cSlot) { return run(cSlot, -1, 1); }

uint32_t I87124_StopAllDevice(uint8_t cSlot) { return run(cSlot, -1, 0); }

uint32_t I87124_AddDevice(uint8_t cSlot, uint8_t DesMACID, uint16_t Explicit_EPR)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    device_t *d = &cards[cSlot].dev[DesMACID];
    if (d->added) return ERR_ALREADY_IN_SCANLIST;
    memset(d, 0, sizeof *d);
    d->added = d->con[0].added = 1;
    d->con[0].epr = Explicit_EPR;
    return 0;
}

uint32_t I87124_RemoveDevice(uint8_t cSlot, uint8_t DesMACID)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    device_t *d = &cards[cSlot].dev[DesMACID];
    if (!d->added) return ERR_NOT_IN_SCANLIST;
    memset(d, 0, sizeof *d);
    return 0;
}

uint32_t I87124_AddIOConnection(uint8_t cSlot, uint8_t DesMACID, uint8_t ConType,
                                uint16_t DeviceInputLen, uint16_t DeviceOutputLen, uint16_t EPR)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    device_t *d = &cards[cSlot].dev[DesMACID];
    if (ConType == 0 || ConType >= CONTYPES || DeviceInputLen > MAX_IO || DeviceOutputLen > MAX_IO)
        return ERR_OUT_OF_RANGE;
    if (!d->added) return ERR_NOT_IN_SCANLIST;
    connection_t *k = &d->con[ConType];
    if (k->added) return ERR_ALREADY_IN_SCANLIST;
    memset(k, 0, sizeof *k);
    k->added = 1;
    k->in_len = DeviceInputLen;
    k->out_len = DeviceOutputLen;
    k->epr = EPR;
    return 0;
}

uint32_t I87124_RemoveIOConnection(uint8_t cSlot, uint8_t DesMACID, uint8_t ConType)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    connection_t *k = ConType ? connection(&cards[cSlot], DesMACID, ConType) : NULL;
    if (!k) return ERR_NOT_IN_SCANLIST;
    memset(k, 0, sizeof *k);
    return 0;
}

uint32_t I87124_ClearAllConfig(uint8_t cSlot)
{
    uint32_t err = check(cSlot, 0);
    if (!err) memset(cards[cSlot].dev, 0, sizeof cards[cSlot].dev);
    return err;
}

uint32_t I87124_GetScanList(uint8_t cSlot, uint16_t *TotalDevices, uint8_t *DesMACIDList, uint8_t *ConnectionTypeList,
                            uint16_t *InputDataLenList, uint16_t *OutputDataLenList, uint16_t *EPR_List)
{
    uint32_t err = check(cSlot, 0);
    if (err) return err;
    *TotalDevices = list_connections(&cards[cSlot], -1, DesMACIDList, ConnectionTypeList,
                                     InputDataLenList, OutputDataLenList, EPR_List);
    return 0;
}

uint32_t I87124_GetDeviceInfoFromScanList(uint8_t cSlot, uint8_t DesMACID, uint16_t *ListCount, uint8_t *ConnectionTypeList,
                                          uint16_t *InputDataLenList, uint16_t *OutputDataLenList, uint16_t *EPRList)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    if (!cards[cSlot].dev[DesMACID].added) return ERR_NOT_IN_SCANLIST;
    *ListCount = list_connections(&cards[cSlot], DesMACID, NULL, ConnectionTypeList,
                                  InputDataLenList, OutputDataLenList, EPRList);
    return 0;
}

/* Replaces the scan list with the entries, each device's explicit entry (type 0) before its I/O ones. */
uint32_t I87124_ImportEEPROM(uint8_t cSlot, uint16_t ListCount, uint8_t *DesMACIDList, uint8_t *ConnectionTypeList,
                             uint16_t *InputDataLenList, uint16_t *OutputDataLenList, uint16_t *EPR_List)
{
    uint32_t err = I87124_ClearAllConfig(cSlot);
    for (uint16_t i = 0; i < ListCount && !err; i++)
        err = ConnectionTypeList[i] == 0
            ? I87124_AddDevice(cSlot, DesMACIDList[i], EPR_List[i])
            : I87124_AddIOConnection(cSlot, DesMACIDList[i], ConnectionTypeList[i],
                                     InputDataLenList[i], OutputDataLenList[i], EPR_List[i]);
    return err;
}

uint32_t I87124_SearchAllDevices(uint8_t cSlot)
{
    uint32_t err = check(cSlot, 0);
    if (err) return err;
    card_t *c = &cards[cSlot];
    c->searched = 1;
    for (int m = 0; m < MACS; m++) c->found[m] = c->slave[m].on_bus;
    return 0;
}

uint32_t I87124_SearchSpecificDevice(uint8_t cSlot, uint16_t ListCount, uint8_t *DesMACIDList)
{
    uint32_t err = check(cSlot, 0);
    for (uint16_t i = 0; i < ListCount && !err; i++) err = check(cSlot, DesMACIDList[i]);
    if (err) return err;
    card_t *c = &cards[cSlot];
    c->searched = 1;
    memset(c->found, 0, sizeof c->found);
    for (uint16_t i = 0; i < ListCount; i++) c->found[DesMACIDList[i]] = c->slave[DesMACIDList[i]].on_bus;
    return 0;
}

uint32_t I87124_IsSearchOK(uint8_t cSlot)
{
    uint32_t err = check(cSlot, 0);
    return err ? err : cards[cSlot].searched ? 0 : ERR_NO_REQUEST;
}

uint32_t I87124_GetSearchedDevices(uint8_t cSlot, uint16_t *TotalDevices, uint8_t *DesMACID, uint8_t *Type,
                                   uint16_t *DeviceInputLen, uint16_t *DeviceOutputLen)
{
    uint32_t err = I87124_IsSearchOK(cSlot);
    if (err) return err;
    card_t *c = &cards[cSlot];
    uint16_t n = 0;
    for (int m = 0; m < MACS; m++)
        for (int t = 0; t < CONTYPES; t++)
            if (c->found[m] && c->slave[m].has[t]) {
                DesMACID[n] = m; Type[n] = t;
                DeviceInputLen[n] = c->slave[m].in_len[t];
                DeviceOutputLen[n] = c->slave[m].out_len[t];
                n++;
            }
    *TotalDevices = n;
    return 0;
}

uint32_t I87124_SetAttribute(uint8_t cSlot, uint8_t DesMACID, uint8_t ClassID, uint8_t InstanceID,
                             uint8_t AttributeID, uint16_t DataLen, uint8_t *DATA)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    card_t *c = &cards[cSlot];
    new_request(c, DesMACID, REQ_SET_ATTR)->result =
        write_attribute(&c->slave[DesMACID], ClassID, InstanceID, AttributeID, DataLen, DATA);
    return 0;
}

uint32_t I87124_IsSetAttributeOK(uint8_t cSlot, uint8_t DesMACID)
{
    return answer(cSlot, DesMACID, REQ_SET_ATTR, NULL, NULL);
}

uint32_t I87124_GetAttribute(uint8_t cSlot, uint8_t DesMACID, uint8_t ClassID, uint8_t InstanceID, uint8_t AttributeID)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    card_t *c = &cards[cSlot];
    request_t *r = new_request(c, DesMACID, REQ_GET_ATTR);
    r->result = read_attribute(&c->slave[DesMACID], ClassID, InstanceID, AttributeID, r);
    return 0;
}

uint32_t I87124_IsGetAttributeOK(uint8_t cSlot, uint8_t DesMACID)
{
    return answer(cSlot, DesMACID, REQ_GET_ATTR, NULL, NULL);
}

uint32_t I87124_GetAttributeValue(uint8_t cSlot, uint8_t DesMACID, uint16_t *DataLen, uint8_t *DATA)
{
    return answer(cSlot, DesMACID, REQ_GET_ATTR, DataLen, DATA);
}

/* Service 0x0E Get_Attribute_Single and 0x10 Set_Attribute_Single: attribute ID in DATA[0], a value to set after it. */
uint32_t I87124_SendExplicitMSG(uint8_t cSlot, uint8_t DesMACID, uint8_t ServiceID, uint8_t ClassID,
                                uint8_t InstanceID, uint16_t DataLen, uint8_t *DATA)
{
    uint32_t err = check(cSlot, DesMACID);
    if (err) return err;
    card_t *c = &cards[cSlot];
    slave_t *s = &c->slave[DesMACID];
    request_t *r = new_request(c, DesMACID, REQ_MSG);
    if (ServiceID == 0x0E && DataLen >= 1)
        r->result = read_attribute(s, ClassID, InstanceID, DATA[0], r);
    else if (ServiceID == 0x10 && DataLen >= 1)
        r->result = write_attribute(s, ClassID, InstanceID, DATA[0], DataLen - 1, DATA + 1);
    else
        r->result = ERR_BAD_SERVICE;
    return 0;
}

uint32_t I87124_IsExplicitMSGRespOK(uint8_t cSlot, uint8_t DesMACID)
{
    return answer(cSlot, DesMACID, REQ_MSG, NULL, NULL);
}

uint32_t I87124_GetExplicitMSGRespValue(uint8_t cSlot, uint8_t DesMACID, uint16_t *DataLen, uint8_t *DATA)
{
    return answer(cSlot, DesMACID, REQ_MSG, DataLen, DATA);
}

uint32_t I87124_WriteOutputData(uint8_t cSlot, uint8_t DesMACID, uint8_t ConType, uint16_t IOLen, uint8_t *IODATA)
{
    connection_t *k;
    uint32_t err = io_connection(cSlot, DesMACID, ConType, &k);
    if (err) return err;
    if (!cards[cSlot].dev[DesMACID].started) return ERR_DEVICE_STOPPED;
    if (IOLen > k->out_len) return ERR_OUT_OF_RANGE;
    memcpy(k->out, IODATA, IOLen);
    k->written = IOLen;
    return 0;
}

uint32_t I87124_ReadbackOutputData(uint8_t cSlot, uint8_t DesMACID, uint8_t ConType, uint16_t *IOLen, uint8_t *IODATA)
{
    connection_t *k;
    uint32_t err = io_connection(cSlot, DesMACID, ConType, &k);
    if (err) return err;
    *IOLen = k->written;
    memcpy(IODATA, k->out, k->written);
    return 0;
}

uint32_t I87124_ReadInputData(uint8_t cSlot, uint8_t DesMACID, uint8_t ConType, uint16_t *IOLen, uint8_t *IODATA)
{
    connection_t *k;
    uint32_t err = I87124_GetSlaveStatus(cSlot, DesMACID);
    if (!err) err = io_connection(cSlot, DesMACID, ConType, &k);
    if (err) return err;
    *IOLen = k->in_len;
    memset(IODATA, 0, k->in_len);
    memcpy(IODATA, k->out, k->written < k->in_len ? k->written : k->in_len);
    return 0;
}
