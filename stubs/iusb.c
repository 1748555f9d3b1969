/* Stand-in for the instrument's USB driver IUSB.dll, which cannot be had here. The instrument is
 * the folder named by the environment variable IUSB_DEVICE: instrument.ini holds its settings as
 * Key=Value lines, and its files lie beside it under their 12-character names. Only the entry
 * points Data Loader calls are here. Each returns 0 on success. It releases no instrument. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

enum { SOFTWARE_VER, SERIAL_NO, PRODUCT_TYPE, PRODUCT_NAME, SERVICE_CODE, UNIT, ROUNDING,
       LANGUAGE, AVERAGE_NR, INVERSE_STAFF, CONTRAST, KEYS };
static const char *keys[KEYS] = { "SoftwareVer", "SerialNo", "ProductType", "ProductName",
    "ServiceCode", "Unit", "Rounding", "Language", "AverageNr", "InverseStaff", "Contrast" };
static char values[KEYS][64];
static char folder[4096];
static int connected;

static void path_of(char *path, size_t size, const char *name)
{
    snprintf(path, size, "%s/%s", folder, name);
}

/* A file name comes as 12 bytes, or fewer ended by a zero byte. */
static void file_path(char *path, size_t size, const uint8_t *name12)
{
    char name[13] = { 0 };
    memcpy(name, name12, 12);
    path_of(path, size, name);
}

int16_t USBInit(void)
{
    const char *device = getenv("IUSB_DEVICE");
    char path[4200], line[256];
    FILE *ini;
    connected = 0;
    if (device == NULL)
        return 1;
    snprintf(folder, sizeof folder, "%s", device);
    path_of(path, sizeof path, "instrument.ini");
    ini = fopen(path, "r");
    if (ini == NULL)
        return 1;
    memset(values, 0, sizeof values);
    while (fgets(line, sizeof line, ini)) {
        char *equals = strchr(line, '=');
        line[strcspn(line, "\r\n")] = 0;
        if (equals == NULL)
            continue;
        *equals = 0;
        for (int k = 0; k < KEYS; k++)
            if (strcmp(line, keys[k]) == 0)
                snprintf(values[k], sizeof values[k], "%s", equals + 1);
    }
    fclose(ini);
    connected = 1;
    return 0;
}

int16_t USBEnd(void)
{
    connected = 0;
    return 0;
}

/* Text values go into a buffer of size bytes, ended by a zero byte. */
static int16_t get_text(int key, uint8_t *buffer, size_t size)
{
    if (!connected)
        return 1;
    memset(buffer, 0, size);
    strncpy((char *)buffer, values[key], size - 1);
    return 0;
}

/* A text value is taken from length bytes, or fewer ended by a zero byte. */
static int16_t set_text(int key, const uint8_t *buffer, size_t length)
{
    if (!connected)
        return 1;
    memset(values[key], 0, sizeof values[key]);
    memcpy(values[key], buffer, length);
    return 0;
}

static int16_t get_number(int key, int32_t *value)
{
    if (!connected)
        return 1;
    *value = atoi(values[key]);
    return 0;
}

static int16_t set_number(int key, const int32_t *value)
{
    if (!connected)
        return 1;
    snprintf(values[key], sizeof values[key], "%d", *value);
    return 0;
}

int16_t USBGetSoftwareVer(uint8_t *text) { return get_text(SOFTWARE_VER, text, 11); }
int16_t USBGetSerialNo(uint8_t *text) { return get_text(SERIAL_NO, text, 11); }
int16_t USBGetProductType(uint8_t *text) { return get_text(PRODUCT_TYPE, text, 17); }
int16_t USBGetProductName(uint8_t *text) { return get_text(PRODUCT_NAME, text, 17); }
int16_t USBSetProductName(const uint8_t *text) { return set_text(PRODUCT_NAME, text, 12); }
int16_t USBSetProductType(const uint8_t *text) { return set_text(PRODUCT_TYPE, text, 8); }
int16_t USBSetSerialNo(const uint8_t *text) { return set_text(SERIAL_NO, text, 8); }
int16_t USBGetServiceCode(int32_t *value) { return get_number(SERVICE_CODE, value); }
int16_t USBGetUnit(int32_t *value) { return get_number(UNIT, value); }
int16_t USBSetUnit(const int32_t *value) { return set_number(UNIT, value); }
int16_t USBGetRounding(int32_t *value) { return get_number(ROUNDING, value); }
int16_t USBSetRounding(const int32_t *value) { return set_number(ROUNDING, value); }
int16_t USBGetLanguage(int32_t *value) { return get_number(LANGUAGE, value); }
int16_t USBSetLanguage(const int32_t *value) { return set_number(LANGUAGE, value); }
int16_t USBGetAverageNr(int32_t *value) { return get_number(AVERAGE_NR, value); }
int16_t USBSetAverageNr(const int32_t *value) { return set_number(AVERAGE_NR, value); }
int16_t USBGetInverseStaff(int32_t *value) { return get_number(INVERSE_STAFF, value); }
int16_t USBSetInverseStaff(const int32_t *value) { return set_number(INVERSE_STAFF, value); }
int16_t USBGetContrast(int32_t *value) { return get_number(CONTRAST, value); }
int16_t USBSetContrast(const int32_t *value) { return set_number(CONTRAST, value); }

/* Writes the settings back to instrument.ini. */
int16_t USBSaveSettings(void)
{
    char path[4200];
    FILE *ini;
    if (!connected)
        return 1;
    path_of(path, sizeof path, "instrument.ini");
    ini = fopen(path, "w");
    if (ini == NULL)
        return 1;
    for (int k = 0; k < KEYS; k++)
        fprintf(ini, "%s=%s\n", keys[k], values[k]);
    return fclose(ini) == 0 ? 0 : 1;
}

/* The file's size in bytes, or -1 when the instrument has no such file. */
int32_t USBGetFileSize(const uint8_t *name)
{
    char path[4200];
    FILE *file;
    long size;
    if (!connected)
        return -1;
    file_path(path, sizeof path, name);
    file = fopen(path, "rb");
    if (file == NULL)
        return -1;
    fseek(file, 0, SEEK_END);
    size = ftell(file);
    fclose(file);
    return (int32_t)size;
}

/* Reads at most size bytes of the file into data. */
int16_t USBGetFile(const uint8_t *name, uint8_t *data, int32_t size)
{
    char path[4200];
    FILE *file;
    if (!connected || size < 0)
        return 1;
    file_path(path, sizeof path, name);
    file = fopen(path, "rb");
    if (file == NULL)
        return 1;
    fread(data, 1, (size_t)size, file);
    fclose(file);
    return 0;
}

/* The record is a 4-byte length, the 12-byte file name and then the file's data, size bytes in
 * all; the data becomes that file of the instrument. */
int16_t USBPutFile(const uint8_t *record, int32_t size)
{
    char path[4200];
    FILE *file;
    size_t written;
    if (!connected || size < 16)
        return 1;
    file_path(path, sizeof path, record + 4);
    file = fopen(path, "wb");
    if (file == NULL)
        return 1;
    written = fwrite(record + 16, 1, (size_t)size - 16, file);
    if (fclose(file) != 0 || written != (size_t)size - 16)
        return 1;
    return 0;
}

/* No release code is accepted here. */
int16_t USBCompareCode(const int32_t *code)
{
    (void)code;
    return 1;
}

int16_t USBGetReleasedFlag(int32_t *flag)
{
    if (!connected)
        return 1;
    *flag = 0;
    return 0;
}
