/* Stand-in for the phone's HTCSensorSDK.dll, the G-sensor driver. The sensor reads
   "TiltX TiltY Orientation" afresh from the text file named by HTC_SENSOR on every read; it is
   present while that file exists. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define SENSOR_HANDLE 0x200

typedef struct {
    short TiltX, TiltY, Orientation, Unknown1;
    int AngleY, AngleX, Unknown2;
} SENSORDATA;

static FILE *open_sensor(void)
{
    const char *name = getenv("HTC_SENSOR");
    return name ? fopen(name, "r") : NULL;
}

int HTCSensorOpen(int sensor)
{
    FILE *file = open_sensor();
    if (!file)
        return 0;
    fclose(file);
    return SENSOR_HANDLE;
}

int HTCSensorGetDataOutput(int handle, SENSORDATA *data)
{
    int x, y, z, n;
    FILE *file = handle == SENSOR_HANDLE ? open_sensor() : NULL;
    if (!file)
        return 0;
    n = fscanf(file, "%d %d %d", &x, &y, &z);
    fclose(file);
    if (n != 3)
        return 0;
    memset(data, 0, sizeof *data);
    data->TiltX = x;
    data->TiltY = y;
    data->Orientation = z;
    return 1;
}
