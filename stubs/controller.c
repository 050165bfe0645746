/*
 * Stand-in for the robotics controller and its two Windows driver DLLs,
 * umFish50.DLL and ftMscLib.dll; no real controller or driver is behind it.
 * Built by stubs/Makefile into bin/umFish50.DLL and bin/ftMscLib.dll.
 *
 * The controller on serial port COMn is the file COMn in the current working
 * directory. It holds the inputs, one NAME=VALUE a line (I1..I12, C1..C4,
 * ESC), and is read afresh at every input call; a missing name reads 0.
 * Every lamp, PWM or motor call prints one line on standard error, such as
 * O5=512; a motor's line is Mn=direction,speed. Port numbers are zero-based.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define ctxError 0xE000C001u

static char port[64];
static int cleared[4];
static int motorStart[4];
static int motorCount[4];

static int readValue(const char *name)
{
    char line[256];
    int value = 0;
    size_t len = strlen(name);
    FILE *f = fopen(port, "r");
    if (f == NULL)
        return 0;
    while (fgets(line, sizeof line, f) != NULL)
        if (strncmp(line, name, len) == 0 && line[len] == '=')
            value = atoi(line + len + 1);
    fclose(f);
    return value;
}

static int readPort(char kind, int nr)
{
    char name[16];
    snprintf(name, sizeof name, "%c%d", kind, nr + 1);
    return readValue(name);
}

static int openPort(const char *name)
{
    snprintf(port, sizeof port, "%s", name);
    return access(port, F_OK) == 0;
}

/* umFish50.DLL */

int txOpenController(int ComNr)
{
    char name[16];
    snprintf(name, sizeof name, "COM%d", ComNr);
    return openPort(name) ? 0 : (int)ctxError;
}

int txCloseController(void) { return 0; }

int txGetInput(int ctrId, int inpNr) { return readPort('I', inpNr) != 0; }
int txGetAnalog(int ctrId, int inpNr) { return readPort('I', inpNr); }
int txGetDistance(int ctrId, int inpNr) { return readPort('I', inpNr); }
int txGetTrack(int ctrId, int inpNr) { return readPort('I', inpNr); }
int txGetVoltage(int ctrId, int inpNr) { return readPort('I', inpNr); }

int txGetCounter(int ctrId, int cntNr) { return readPort('C', cntNr) - cleared[cntNr]; }

int txClearCounter(int ctrId, int cntNr)
{
    cleared[cntNr] = readPort('C', cntNr);
    return 0;
}

int txSetLamp(int ctrId, int outNr, int OnOff)
{
    fprintf(stderr, "O%d=%d\n", outNr + 1, OnOff);
    return 0;
}

int txSetMotor(int ctrId, int motNr, int dir, int speed)
{
    fprintf(stderr, "M%d=%d,%d\n", motNr + 1, dir, speed);
    return 0;
}

int txStartMotor(int ctrId, int motNr, int dir, int speed, int iCount, int robMode)
{
    motorStart[motNr] = readPort('C', motNr);
    motorCount[motNr] = iCount;
    return txSetMotor(ctrId, motNr, dir, speed);
}

int txIsMotorReady(int ctrId, int motNr)
{
    return readPort('C', motNr) - motorStart[motNr] >= motorCount[motNr];
}

void txSleep(int mSek)
{
    struct timespec t = { mSek / 1000, (mSek % 1000) * 1000000L };
    nanosleep(&t, NULL);
}

int txEsc(void) { return readValue("ESC"); }

int txGetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (int)((unsigned)t.tv_sec * 1000u + (unsigned)(t.tv_nsec / 1000000));
}

/* ftMscLib.dll */

unsigned ftxInitLib(void) { return 0; }
unsigned ftxCloseLib(void) { return 0; }

unsigned ftxOpenComDevice(const char *ComName, unsigned Baud, unsigned *err)
{
    *err = openPort(ComName) ? 0 : ctxError;
    return *err == 0;
}

unsigned ftxCloseDevice(unsigned ftHandle) { return 0; }
unsigned ftxStartTransferArea(unsigned ftHandle) { return 0; }
unsigned ftxStopTransferArea(unsigned ftHandle) { return 0; }

unsigned SetFtUniConfig(unsigned ftHandle, int devId, int ioId, int mode, int digital) { return 0; }

unsigned GetInIOValue(unsigned ftHandle, int devId, int ioId, short *Value, int *overrun)
{
    *Value = (short)readPort('I', ioId);
    *overrun = 0;
    return 0;
}

unsigned SetOutPwmValues(unsigned ftHandle, int devId, int outId, int duty)
{
    return txSetLamp(devId, outId, duty);
}
