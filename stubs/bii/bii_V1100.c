/*
 * Stand-in for the fingerprint reader's driver library bii_V1100.dll (a serial-port reader that
 * enrols, stores and verifies fingerprint templates). It exports the BII_* entry points of
 * KeyPro/src/modPublic.vb that KeyPro calls, with the same arguments and structures, and does
 * the reader's work here:
 *   - the templates the reader holds are kept in bii_templates.dat beside this library
 *     (a 4-byte global threshold, then BII_Template records);
 *   - the finger lying on the sensor is named by the first line of bii_finger.txt beside this
 *     library (no file or an empty line: no finger). Each name gives its own ridge pattern and
 *     template, so the same name matches itself and no other.
 * Mono finds it for Lib "bii_V1100.dll" as libbii_V1100.so beside KeyPro.exe.
 * Return codes as the callers read them: 1 done, 2 finger captured, -16 no finger; other
 * negatives are errors (-1 port, -3 argument, -4 file, -5 no such template, -6 reader full,
 * -7 no enrolment started). Async arguments are accepted; every call completes before it returns.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>

typedef struct { int32_t ID, Index, AdminLevel; } BII_AdminList;
typedef struct {
    int32_t id, employee_id, password;
    uint8_t sensor_version, template_version, nam[15], finger, Admin_Level, schedule, security_thresh;
    uint8_t noise_level[17], corramb[2], ihcor[2], ivcore[2], temp_xoffset, temp_yoffset, index;
    uint8_t inphase[284];
} BII_Template;

#define MAX_TEMPLATES 4000
#define SENSOR_ROWS 256
#define SENSOR_COLS 256

static BII_Template store[MAX_TEMPLATES];
static int32_t count, thresh = 60, port;
static int pending;                 /* enrolment started */
static BII_Template enrolling;
static uint8_t image[SENSOR_ROWS * SENSOR_COLS];

int32_t BII_Open_PC_Comm(int32_t Port);

/* path of a file in the folder this library was loaded from */
static const char *beside(const char *name)
{
    static char path[4096];
    Dl_info di;
    dladdr((void *)BII_Open_PC_Comm, &di);
    const char *slash = strrchr(di.dli_fname, '/');
    int n = slash ? (int)(slash - di.dli_fname + 1) : 0;
    snprintf(path, sizeof path, "%.*s%s", n, di.dli_fname, name);
    return path;
}

static void load(void)
{
    FILE *f = fopen(beside("bii_templates.dat"), "rb");
    count = 0;
    if (!f) return;
    if (fread(&thresh, 4, 1, f) == 1)
        count = (int32_t)fread(store, sizeof(BII_Template), MAX_TEMPLATES, f);
    fclose(f);
}

static int save(void)
{
    FILE *f = fopen(beside("bii_templates.dat"), "wb");
    if (!f) return -4;
    fwrite(&thresh, 4, 1, f);
    fwrite(store, sizeof(BII_Template), count, f);
    return fclose(f) == 0 ? 1 : -4;
}

/* reads the finger on the sensor; 0 when there is none, else a hash of its name */
static uint64_t finger_on_sensor(void)
{
    char line[256] = "";
    FILE *f = fopen(beside("bii_finger.txt"), "r");
    if (!f) return 0;
    if (!fgets(line, sizeof line, f)) line[0] = 0;
    fclose(f);
    line[strcspn(line, "\r\n")] = 0;
    if (!line[0]) return 0;
    uint64_t h = 1469598103934665603ULL;                   /* FNV-1a */
    for (char *p = line; *p; p++) h = (h ^ (uint8_t)*p) * 1099511628211ULL;
    return h | 1;
}

static uint8_t next_byte(uint64_t *s)                      /* xorshift64 */
{
    *s ^= *s << 13; *s ^= *s >> 7; *s ^= *s << 17;
    return (uint8_t)(*s >> 32);
}

/* fills the measured parts of a template from the finger */
static void features(uint64_t finger, BII_Template *t)
{
    uint64_t s = finger;
    for (int i = 0; i < 17; i++) t->noise_level[i] = next_byte(&s);
    for (int i = 0; i < 2; i++) { t->corramb[i] = next_byte(&s); t->ihcor[i] = next_byte(&s); t->ivcore[i] = next_byte(&s); }
    t->temp_xoffset = next_byte(&s); t->temp_yoffset = next_byte(&s);
    for (int i = 0; i < 284; i++) t->inphase[i] = next_byte(&s);
}

/* 0..100: the share of the probe's inphase bytes found in the stored template */
static int32_t score(const BII_Template *a, const BII_Template *b)
{
    int same = 0;
    for (int i = 0; i < 284; i++) same += a->inphase[i] == b->inphase[i];
    return same * 100 / 284;
}

static int find(int32_t id, int32_t index)
{
    for (int i = 0; i < count; i++)
        if (store[i].id == id && store[i].index == index) return i;
    return -1;
}

/* the sensor image of the finger: rings around a centre that depends on the finger */
static void capture(uint64_t finger)
{
    int cy = 64 + (int)(finger % 128), cx = 64 + (int)(finger / 128 % 128), w = 5 + (int)(finger / 16384 % 4);
    for (int r = 0; r < SENSOR_ROWS; r++)
        for (int c = 0; c < SENSOR_COLS; c++) {
            int d2 = (r - cy) * (r - cy) + (c - cx) * (c - cx), d = 0;
            while ((d + 1) * (d + 1) <= d2) d++;
            image[r * SENSOR_COLS + c] = (d / w) % 2 ? 0x30 : 0xD0;
        }
}

int32_t BII_Open_PC_Comm(int32_t Port)
{
    if (Port < 1) return -1;
    port = Port;
    load();
    return 1;
}

int32_t BII_Close_PC_Comm(void)
{
    int32_t was = port;
    port = 0; pending = 0;
    return was ? 1 : -1;
}

int32_t BII_Purge_Port(int32_t Tx_Rx_Flag) { return port ? 1 : -1; }

int32_t BII_Set_PC_Baud_Rate(int32_t BaudRate)
{
    if (!port) return -1;
    if (BaudRate != 9600 && BaudRate != 19200 && BaudRate != 38400 && BaudRate != 57600 && BaudRate != 115200) return -3;
    return 1;
}

int32_t BII_Start_FPREnroll(int32_t TemplateID, int32_t Async)
{
    if (!port) return -1;
    uint64_t finger = finger_on_sensor();
    if (!finger) return -16;
    int32_t id = TemplateID;
    int index = 0;
    while (index < 256 && find(id, index) >= 0) index++;
    if (count >= MAX_TEMPLATES || index > 255) return -6;
    memset(&enrolling, 0, sizeof enrolling);
    enrolling.id = id; enrolling.employee_id = id; enrolling.index = (uint8_t)index;
    enrolling.sensor_version = 1; enrolling.template_version = 1; enrolling.security_thresh = (uint8_t)thresh;
    features(finger, &enrolling);
    capture(finger);
    pending = 1;
    return 2;
}

/* Quality and Content of the last capture */
int32_t BII_Finish_FPREnroll(int32_t *Quality, int32_t *Content, int32_t Async)
{
    int ridge = 0;
    if (!port) return -1;
    if (!pending) return -7;
    pending = 0;
    for (int i = 0; i < SENSOR_ROWS * SENSOR_COLS; i++) ridge += image[i] == 0x30;
    *Content = ridge * 100 / (SENSOR_ROWS * SENSOR_COLS);     /* share of the sensor the ridges cover */
    *Quality = 100 - 2 * (*Content > 50 ? *Content - 50 : 50 - *Content);
    store[count++] = enrolling;
    return save();
}

int32_t BII_Get_Num_Templates(void) { return port ? count : -1; }

/* one entry per stored template; the caller's array holds MAX_TEMPLATES entries or more */
int32_t BII_Get_Template_Admin_List(BII_AdminList *AdminTemplateList, int32_t OptionType)
{
    if (!port) return -1;
    for (int i = 0; i < count; i++) {
        AdminTemplateList[i].ID = store[i].id;
        AdminTemplateList[i].Index = store[i].index;
        AdminTemplateList[i].AdminLevel = store[i].Admin_Level;
    }
    return 1;
}

int32_t BII_Get_Template(int32_t template_number, int32_t template_index, BII_Template *the_template)
{
    if (!port) return -1;
    int i = find(template_number, template_index);
    if (i < 0) return -5;
    *the_template = store[i];
    return 1;
}

/* stores the template under its id and index, replacing one already there */
int32_t BII_Send_Template(BII_Template *FPTemplate, int32_t Async)
{
    if (!port) return -1;
    int i = find(FPTemplate->id, FPTemplate->index);
    if (i < 0 && count >= MAX_TEMPLATES) return -6;
    store[i < 0 ? count++ : i] = *FPTemplate;
    return save();
}

/* erases the listed (id, index) pairs; Num_Templates -1 erases every template */
int32_t BII_Erase_Templates(int32_t *TemplateID_List, int32_t *TemplateIndexList, int32_t Num_Templates, int32_t Async)
{
    int32_t r = 1;
    if (!port) return -1;
    if (Num_Templates == -1) count = 0;
    for (int n = 0; n < Num_Templates; n++) {
        int i = find(TemplateID_List[n], TemplateIndexList[n]);
        if (i < 0) { r = -5; continue; }
        memmove(&store[i], &store[i + 1], (count - i - 1) * sizeof(BII_Template));
        count--;
    }
    int32_t s = save();
    return r == 1 ? s : r;
}

/* compares the finger on the sensor with the templates stored under Template_ID (the first
   Num_Templates_Compare of them, all when 0); Score gets the best score, 1 when it reaches the
   threshold, 0 when not */
int32_t BII_Verify(int32_t Template_ID, int32_t *Score, int32_t Num_Templates_Compare, int32_t Async)
{
    BII_Template probe;
    int compared = 0;
    if (!port) return -1;
    uint64_t finger = finger_on_sensor();
    if (!finger) return -16;
    features(finger, &probe);
    *Score = 0;
    for (int i = 0; i < count && (Num_Templates_Compare <= 0 || compared < Num_Templates_Compare); i++)
        if (store[i].id == Template_ID) {
            int32_t s = score(&probe, &store[i]);
            if (s > *Score) *Score = s;
            compared++;
        }
    if (!compared) return -5;
    return *Score >= thresh ? 1 : 0;
}

int32_t BII_Full_Version(uint8_t *DllVersion, uint8_t *AlgorithmVersion, uint8_t *KernalVersion, uint8_t *PICVersion)
{
    if (!port) return -1;
    strcpy((char *)DllVersion, "bii_V1100 stand-in 1.1.0.0");
    strcpy((char *)AlgorithmVersion, "inphase byte match");
    strcpy((char *)KernalVersion, "stand-in");
    strcpy((char *)PICVersion, "none");
    return 1;
}

int32_t BII_Get_Global_Thresh(void) { return port ? thresh : -1; }

int32_t BII_Set_Global_Thresh(int32_t Thresh, int32_t Async)
{
    if (!port) return -1;
    if (Thresh < 0 || Thresh > 100) return -3;
    thresh = Thresh;
    return save();
}
