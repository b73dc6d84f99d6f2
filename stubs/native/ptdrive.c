/* Stand-in for the servo drive and the drive maker's communication DLLs PTUsbDrvIF.dll (USB),
 * PTM.dll (RS-232) and PTWifiDrvIF.dll (Wi-Fi): one plain simulated drive, connected on USB
 * amp number 0, on RS-232 port 1 at 9600 baud, and on Wi-Fi at this machine's 127.0.0.1.
 * It is not the drive's firmware: it answers every command with a well-formed reply of the
 * requested length and an OK status (but for a refused parameter write), with values from its
 * own state:
 *   identification (model, serial, motor, versions, motor constants), parameters (user classes
 *   0-15 and system classes 16-255, 256 numbers each; the series' own ones, in FACTORY, have their
 *   range and are counted per class, the others are flagged absent) that read back what was
 *   written (one outside the range is refused with status 0x82), an EEPROM copy that an EEPROM
 *   write keeps (saved to $PTDRIVE_EEPROM, default
 *   ~/.ptdrive-eeprom.bin, loaded at power-on; factory values when there is none), the current
 *   alarm and alarm history, the execution-right lock, the extended status items, the I/O state,
 *   the graph settings and trigger, the positioning tables (steps, 16- and 32-bit values), the
 *   motor's position under step, jog and Z-phase search, a restart, the analog input offsets,
 *   frequency response measurement, the factors that keep the motor from turning, the monitor
 *   values of the speed cycle that the graph samples, the real-time auto tuning's trials (a
 *   counter and the measures of one cycle of its motor model; the gains it sets from the stiffness),
 *   the programmable monitor's memory and the deterioration diagnosis values.
 * Commands it does not know get a zero payload and status 0. PTDRIVE_ALARM=<main>[.<sub>] starts
 * it with that alarm, PTDRIVE_CONTROL_MODE=<Pr0.01> in that control mode (0 position, 1 velocity,
 * 2 torque); PTDRIVE_USB_AMP / PTDRIVE_COM_PORT / PTDRIVE_BAUD / PTDRIVE_WIFI_IP move it.
 * PTDRIVE_USB_AMP2=<amp number> puts a second drive of the same model on USB (a gantry's other
 * axis): serial number one higher, its own parameter memory and EEPROM file ($PTDRIVE_EEPROM.2).
 * PTDRIVE_MPPE=1 makes it a drive with the MPPE option.
 * USB request [N, axis, mode<<4|cmd, data(N)...], reply [len, axis, mode<<4|cmd, payload(len)...]
 * whose last payload byte is the status. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

#define ER_OK 0u
#define ER_BAD_PARAM 0xE0000001u
#define ER_AXIS_NOT_FOUND 0xE0000002u
#define ER_INVALID_AMPHDL 0xE0000005u
#define ER_RCV_SIZE 0xE0000006u
#define ER_TIMEOUT 0xE0000007u

#define NCLASS 256
#define NNO 256

/* ---- identification ---- */
static const char AMP_MODEL[] = "LV1A05SD****";     /* 12 characters, '*' pads */
static const char MOT_MODEL[] = "LM040A1*****";
static const uint8_t AMP_SERIAL[4] = { 24, 1, 0xD2, 0x04 };  /* year, month, number 1234 LE */
static const uint8_t MOT_SERIAL[4] = { 24, 2, 0x64, 0x00 };
static const uint8_t VER[3][4] = { { 0x10, 0x10, 0x10, 0x12 }, { 0x10, 0x00, 0x10, 0x03 }, { 0x10, 0x00, 0x10, 0x01 } };  /* CPUs 0-2, BCD: version 1.10, 1.00, 1.00; revision 1.12, 1.03, 1.01 */
/* CPU cpu's version (sub 0) or revision (sub 1) as text, "00.00" past its last revision part, none for a CPU it lacks. */
static void ver_text(char *s, int cpu, int sub)
{
    if (cpu < 3) sprintf(s, sub < 2 ? "%d.%02X" : "00.00", VER[cpu][2 * sub] >> 4, VER[cpu][2 * sub + 1]);
}
static const float MOT_CONST[2] = { 0.14e-4f, 0.19f };   /* rotor inertia (kg m2), rated torque (N m) */

/* The series' parameters with their factory value and range: class, number, value, min, max. */
static const struct { uint8_t c, n; int32_t def, min, max; } FACTORY[] = {
    { 16, 0, 7, 0, 255 }, { 18, 9, 0, -2147483647, 2147483647 },   /* an MPPE drive's only (PTDRIVE_MPPE=1): 16.00 the option (7: MPPE), 18.09 its data */
    /* 0.00-0.04 basic (0.04 inertia ratio: fit gain), 0.05-0.10 command pulse input, mode and electronic gear (setup wizard), 0.13 1st torque limit (the trial run protects it) */
    { 0, 0, 1, 0, 1 }, { 0, 1, 0, 0, 2 }, { 0, 2, 1, 0, 2 }, { 0, 3, 13, 0, 31 }, { 0, 4, 250, 0, 10000 }, { 0, 5, 0, 0, 1 },
    { 0, 6, 0, 0, 1 }, { 0, 7, 1, 0, 3 }, { 0, 8, 10000, 0, 8388608 }, { 0, 9, 0, 0, 1073741824 }, { 0, 10, 10000, 1, 1073741824 },
    { 0, 13, 500, 0, 500 },
    /* 1.00-1.04 gains */
    { 1, 0, 480, 0, 30000 }, { 1, 1, 270, 1, 32767 }, { 1, 2, 210, 1, 10000 }, { 1, 4, 84, 0, 2500 },
    /* 2.01-2.06 notch filters 1-2 (frequency, width, depth) and 2.22 command smoothing (fit gain) */
    { 2, 1, 5000, 50, 5000 }, { 2, 2, 2, 0, 20 }, { 2, 3, 0, 0, 99 }, { 2, 4, 5000, 50, 5000 }, { 2, 5, 2, 0, 20 }, { 2, 6, 0, 0, 99 },
    { 2, 22, 0, 0, 10000 },
    /* 3.00-3.11 velocity command selection and internal velocities, 3.18-3.21 torque command and velocity limit (setup wizard); 3.02-3.03 analog
     * velocity command gain and reversal (analog input adjust); 3.23, 3.26 motor data (MotorAutoSetup.XLS [Parameters]) */
    { 3, 0, 0, 0, 3 }, { 3, 1, 0, 0, 1 }, { 3, 2, 500, 10, 2000 }, { 3, 3, 1, 0, 1 }, { 3, 4, 0, -20000, 20000 },
    { 3, 5, 0, -20000, 20000 }, { 3, 6, 0, -20000, 20000 }, { 3, 7, 0, -20000, 20000 }, { 3, 8, 0, -20000, 20000 },
    { 3, 9, 0, -20000, 20000 }, { 3, 10, 0, -20000, 20000 }, { 3, 11, 0, -20000, 20000 }, { 3, 18, 0, 0, 1 }, { 3, 19, 30, 10, 100 },
    { 3, 20, 0, 0, 1 }, { 3, 21, 0, 0, 20000 }, { 3, 23, 0, 0, 1 }, { 3, 26, 0, 0, 3 },
    /* 4.00-4.07 inputs SI1-SI8, 4.10-4.13 outputs SO1-SO4: function codes for torque, velocity, position, one byte each; 4.22-4.29 analog
     * inputs 1-3: offsets, filters, over-voltage level; 4.31 in-position range (fit gain) */
    { 4, 0, 0x030303, 0, 0xFFFFFF }, { 4, 1, 0x818181, 0, 0xFFFFFF }, { 4, 2, 0x828282, 0, 0xFFFFFF }, { 4, 3, 0x040404, 0, 0xFFFFFF },
    { 4, 4, 0x060606, 0, 0xFFFFFF }, { 4, 5, 0x11110D, 0, 0xFFFFFF }, { 4, 6, 0x09090A, 0, 0xFFFFFF }, { 4, 7, 0, 0, 0xFFFFFF },
    { 4, 10, 0x010101, 0, 0xFFFFFF }, { 4, 11, 0x020202, 0, 0xFFFFFF }, { 4, 12, 0x030303, 0, 0xFFFFFF }, { 4, 13, 0x050504, 0, 0xFFFFFF },
    { 4, 22, 0, -5578, 5578 }, { 4, 23, 0, 0, 6400 }, { 4, 24, 0, 0, 100 }, { 4, 25, 0, -342, 342 }, { 4, 26, 0, 0, 6400 },
    { 4, 28, 0, -342, 342 }, { 4, 29, 0, 0, 6400 }, { 4, 31, 10, 0, 2097152 },
    /* 5.13 over-speed level (the trial run protects it), 5.21-5.23 torque limit (setup wizard), 5.31 axis address */
    { 5, 13, 0, 0, 20000 }, { 5, 21, 1, 0, 6 }, { 5, 22, 500, 0, 500 }, { 5, 23, 0, 0, 1 }, { 5, 31, 0, 0, 127 },
    /* 6.07-6.10 friction compensation (unbalanced, +, -, viscous), 6.15 motor data, 6.28 block operation, 6.32 auto tuning custom bits,
     * 6.47 2DOF bits (on), 6.80-6.89 deterioration diagnosis thresholds (upper, lower: inertia ratio %, torque command 0.1 %,
     * speed r/min, deviation pulses, analog input mV), 6.90-6.92 its conditions (SignMonitor.XLS [SIGN CONDITION]: decision time s,
     * velocity r/min, torque averaging time ms), 6.97 function extension (bit 1 deterioration diagnosis) */
    { 6, 7, 0, -100, 100 }, { 6, 8, 0, -100, 100 }, { 6, 9, 0, -100, 100 }, { 6, 10, 0, 0, 10000 }, { 6, 15, 10000, 1, 2147483647 },
    { 6, 28, 0, 0, 1 }, { 6, 32, 0, -32768, 32767 }, { 6, 47, 1, 0, 32767 }, { 6, 80, 0, 0, 10000 }, { 6, 81, 0, 0, 10000 },
    { 6, 82, 0, -5000, 5000 }, { 6, 83, 0, -5000, 5000 }, { 6, 84, 0, -20000, 20000 }, { 6, 85, 0, -20000, 20000 },
    { 6, 86, 0, -2097152, 2097152 }, { 6, 87, 0, -2097152, 2097152 }, { 6, 88, 0, -10000, 10000 }, { 6, 89, 0, -10000, 10000 },
    { 6, 90, 0, 0, 1000 }, { 6, 91, 0, -20000, 20000 }, { 6, 92, 0, 0, 10000 }, { 6, 97, 0, 0, 0xFFFF },
    /* 7.20-7.22 RTEX communication cycle, command update ratio, function extension; 7.24 monitor command code (RtexMonitor.XLS) */
    { 7, 20, 0, 0, 1 }, { 7, 21, 1, 1, 2 }, { 7, 22, 0, 0, 32767 }, { 7, 24, 0, 0, 255 },
    /* 9.00-9.49 motor data (MotorAutoSetup.XLS [Parameters]) */
    { 9, 0, 0, 0, 3 }, { 9, 1, 0, 0, 32767 }, { 9, 2, 0, 0, 1 }, { 9, 3, 0, 0, 32767 }, { 9, 4, 0, 0, 32767 }, { 9, 5, 0, 0, 32767 },
    { 9, 6, 0, 0, 32767 }, { 9, 7, 0, 0, 32767 }, { 9, 8, 0, 0, 32767 }, { 9, 9, 0, 0, 32767 }, { 9, 10, 0, 0, 32767 },
    { 9, 11, 0, 0, 32767 }, { 9, 12, 0, 0, 32767 }, { 9, 13, 0, 0, 32767 }, { 9, 14, 0, 0, 32767 }, { 9, 20, 0, 0, 32767 },
    { 9, 21, 0, 0, 32767 }, { 9, 30, 0, 0, 32767 }, { 9, 48, 0, 0, 32767 }, { 9, 49, 0, 0, 32767 },
    /* 16.03 motor data (motor auto setup); 16.11-16.14 motor data fit gain 2 reads: pole pairs, inertia, maximum speed [r/min], maximum torque [%] */
    { 16, 3, 0, 0, 32767 }, { 16, 11, 5, 1, 127 }, { 16, 12, 14, 1, 32767 }, { 16, 13, 6000, 1, 32767 }, { 16, 14, 300, 1, 32767 },
    /* objects of the gantry pages (ObjectMonitor.XLS): 607Ch home offset, 6081h/6083h/6084h profile velocity, acceleration, deceleration,
     * 6098h homing method, 6099h:01/02, 609Ah homing speeds and acceleration; 34.55-34.65 electronic gear objects (fit gain 2),
     * numerators and denominators, 1:1 */
    { 34, 39, 0, -2147483647, 2147483647 }, { 34, 46, 10000, 0, 2147483647 }, { 34, 48, 100000, 0, 2147483647 },
    { 34, 49, 100000, 0, 2147483647 }, { 34, 55, 1, 1, 2147483647 }, { 34, 56, 1, 1, 2147483647 }, { 34, 61, 1, 1, 2147483647 },
    { 34, 62, 1, 1, 2147483647 }, { 34, 64, 1, 1, 2147483647 }, { 34, 65, 1, 1, 2147483647 }, { 34, 69, 35, -128, 127 },
    { 34, 71, 5000, 0, 2147483647 }, { 34, 72, 1000, 0, 2147483647 }, { 34, 73, 100000, 0, 2147483647 },
    /* 35.80-35.82: 5350h-5352h (ObjectMonitor.XLS) */
    { 35, 80, 100, 0, 500 }, { 35, 81, 100, 0, 1000 }, { 35, 82, 50, 0, 20000 },
    /* 60.00-60.07 block table: command and data word of blocks 0-3 (objects 4100h-4107h of ObjectMonitor.XLS); 60.08-60.15: program steps
     * 0-1 (command and data), task 0, custom enable, custom parameter 0, general memory 0 (BlockOperation.XLS) */
    { 60, 0, 0, INT32_MIN, 2147483647 }, { 60, 1, 0, INT32_MIN, 2147483647 }, { 60, 2, 0, INT32_MIN, 2147483647 },
    { 60, 3, 0, INT32_MIN, 2147483647 }, { 60, 4, 0, INT32_MIN, 2147483647 }, { 60, 5, 0, INT32_MIN, 2147483647 },
    { 60, 6, 0, INT32_MIN, 2147483647 }, { 60, 7, 0, INT32_MIN, 2147483647 }, { 60, 8, 0, INT32_MIN, 2147483647 },
    { 60, 9, 0, INT32_MIN, 2147483647 }, { 60, 10, 0, INT32_MIN, 2147483647 }, { 60, 11, 0, INT32_MIN, 2147483647 },
    { 60, 12, 0, INT32_MIN, 2147483647 }, { 60, 13, 0, INT32_MIN, 2147483647 }, { 60, 14, 0, INT32_MIN, 2147483647 },
    { 60, 15, 0, INT32_MIN, 2147483647 },
};
#define NFACTORY ((int)(sizeof FACTORY / sizeof FACTORY[0]))
static int mppe(void) { const char *e = getenv("PTDRIVE_MPPE"); return e && atoi(e) == 1; }
#define FIRST (mppe() ? 0 : 2)

/* ---- state ---- */
typedef struct { int32_t ram[NCLASS][NNO], eep[NCLASS][NNO]; } Mem;
static Mem *mem;
static int lock_held, powered;
static uint8_t alarm_main, alarm_sub, history[14];
static int16_t at_alarm[15][4];            /* data at alarm: 0 the current alarm's, 1-14 the history's */
static const int32_t PMIN = -2147483647, PMAX = 2147483647;
/* extended status items (command 3 mode 13) by kind: a flag and a value. 0: extended commands
 * supported, 1: load mode (a store writes the general-purpose parameters, classes 32 and up, to
 * EEPROM), 2: block operation (flag: refused; 0: not selected), 3: block program (0: none), 5: motor type
 * (flag: no motor answer; 0 rotary), 6: axis kind (flag: single axis) */
static struct { uint8_t flag; int32_t value; } ext_status[8] = { { 1, 1 }, { 0, 0 }, { 0, 0 }, { 0, 1 }, { 0, 0 }, { 0, 0 }, { 1, 0 }, { 0, 0 } };
static uint32_t io_in, io_out;
static uint8_t graph_set[16][24];          /* graph settings by mode: trigger (3), items (7), digital items (8) */
static uint8_t trigger[8];
static int trials;                         /* auto tuning: trials run since the measurement started */
#define NPOP 520
static uint8_t pop_step[NPOP][11];         /* position (8), packed speed, packed mode, pad */
static int16_t pop16[NPOP];
static int32_t pop32[NPOP];
#define NFFT 8192
static int16_t fft_buf[NFFT];              /* the frequency response measurement's samples */

static int second;                         /* the second drive is the one addressed */
static const char *eep_path(void)
{
    static char p[1024];
    const char *e = getenv("PTDRIVE_EEPROM"), *h = getenv("HOME");
    if (e && *e && !second) return e;
    if (e && *e) snprintf(p, sizeof p, "%s.2", e);
    else snprintf(p, sizeof p, "%s/.ptdrive-eeprom%s.bin", h ? h : "/tmp", second ? "2" : "");
    return p;
}

static void eep_save(void)
{
    FILE *f = fopen(eep_path(), "wb");
    if (!f) return;
    fwrite(mem->eep, sizeof mem->eep, 1, f);
    fclose(f);
}

/* The alarm and control mode the drive starts with, at power-on and after a restart: $PTDRIVE_ALARM,
 * $PTDRIVE_CONTROL_MODE. A raised alarm goes to the head of the history, with the drive's data at
 * that moment: the motor speed (r/min) and torque command (%) of the speed cycle at the clock, the
 * main power voltage (140 at the rated supply, which the program scales to its frame's voltage;
 * braking raises it) and the drive temperature (C: 25, one more a minute since power-on, up to 55). */
static int32_t wave_sample(int sig, int k);
static double now_s(void), on_since;
static void start_alarm(void)
{
    const char *a = getenv("PTDRIVE_ALARM");
    if (a && *a && !second) {                 /* the second drive shares the first's alarm */
        char *end;
        int k = (int)(now_s() * 1000) % 1024, v = wave_sample(0, k), t = wave_sample(1, k) / 10;
        alarm_main = (uint8_t)strtol(a, &end, 10);
        alarm_sub = *end == '.' ? (uint8_t)strtol(end + 1, NULL, 10) : 0;
        memmove(history + 1, history, sizeof history - 1);
        memmove(at_alarm[2], at_alarm[1], sizeof at_alarm - 2 * sizeof at_alarm[0]);
        history[0] = alarm_main;
        at_alarm[0][0] = (int16_t)v; at_alarm[0][1] = (int16_t)t;
        at_alarm[0][2] = (int16_t)(140 + (t * v < 0 ? -t * v / 2000 : 0));
        at_alarm[0][3] = (int16_t)(25 + ((now_s() - on_since) / 60 < 30 ? (now_s() - on_since) / 60 : 30));
        memcpy(at_alarm[1], at_alarm[0], sizeof at_alarm[0]);
    }
    if ((a = getenv("PTDRIVE_CONTROL_MODE")) && *a) mem->ram[0][1] = atoi(a);
}

/* Power-on: parameters come from the EEPROM. */
static void power_on(void)
{
    FILE *f;
    if (powered) return;
    powered = 1;
    mem = calloc(1, sizeof *mem);
    f = fopen(eep_path(), "rb");
    if (f) { if (fread(mem->eep, sizeof mem->eep, 1, f) != 1) memset(mem->eep, 0, sizeof mem->eep); fclose(f); }
    else { int i; for (i = FIRST; i < NFACTORY; i++) mem->eep[FACTORY[i].c][FACTORY[i].n] = FACTORY[i].def; }
    memcpy(mem->ram, mem->eep, sizeof mem->ram);
    if (!on_since) on_since = now_s();
    start_alarm();
}

static void put32(uint8_t *p, int32_t v) { p[0] = (uint8_t)v; p[1] = (uint8_t)(v >> 8); p[2] = (uint8_t)(v >> 16); p[3] = (uint8_t)(v >> 24); }
static int32_t get32(const uint8_t *p) { return (int32_t)((uint32_t)p[0] | (uint32_t)p[1] << 8 | (uint32_t)p[2] << 16 | (uint32_t)p[3] << 24); }
static void put16(uint8_t *p, int v) { p[0] = (uint8_t)v; p[1] = (uint8_t)(v >> 8); }

static int factory(uint8_t c, uint8_t n) { int i; for (i = FIRST; i < NFACTORY; i++) if (FACTORY[i].c == c && FACTORY[i].n == n) return i; return -1; }

/* The parameters of a class: one past its highest number. */
static int para_count(uint8_t c) { int i, m = 0; for (i = FIRST; i < NFACTORY; i++) if (FACTORY[i].c == c && FACTORY[i].n + 1 > m) m = FACTORY[i].n + 1; return m; }

/* [class, no, value, min, max, attribute] = 16 bytes; 0xFF 0xFF is an empty slot, and a number
 * the series does not have is flagged absent (0x80); an MPPE drive flags its system classes
 * (16 and up) 0x08, written to EEPROM one at a time with their value (command 8 mode 11) */
static void put_attr(uint8_t *p, uint8_t c, uint8_t n)
{
    int f = factory(c, n);
    p[0] = c; p[1] = n;
    if (c == 0xFF && n == 0xFF) { memset(p + 2, 0, 14); put16(p + 14, 0x80); return; }
    put32(p + 2, mem->ram[c][n]);
    put32(p + 6, f < 0 ? PMIN : FACTORY[f].min);
    put32(p + 10, f < 0 ? PMAX : FACTORY[f].max);
    put16(p + 14, f < 0 ? 0x80 : c >= 16 && mppe() ? 0x08 : 0);
}

/* Graph settings: request byte 0 is 0 to store the rest, 1 to read them back after it. */
static void settings(uint8_t *set, int size, const uint8_t *req, int n, uint8_t *out, int room)
{
    if (n > 0 && req[0] == 0) memcpy(set, req + 1, (size_t)(n - 1 < size ? n - 1 : size));
    if (room > 0) { out[0] = n > 0 ? req[0] : 0; memcpy(out + 1, set, (size_t)(room - 1 < size ? room - 1 : size)); }
}

static void put_pop16(uint8_t *p, int i) { put16(p, pop16[i]); put16(p + 2, -32768); put16(p + 4, 32767); put16(p + 6, 0); }
static void put_pop32(uint8_t *p, int i) { put32(p, pop32[i]); put32(p + 4, PMIN); put32(p + 8, PMAX); put16(p + 12, 0); }

static void stiffness_gains(void);
/* A write outside the parameter's range is refused and the old value kept: status 0x82, error and number over
 * (Glb0.vb BIT_ERR_ERR | BIT_ERR_NUM_OVER), a bit of the 0x7E mask that the program's parameter writes test. */
#define ST_RANGE 0x82
static uint8_t set_para(uint8_t c, uint8_t n, int32_t v)
{
    int f = factory(c, n);
    if (c == 0xFF && n == 0xFF) return 0;
    if (f >= 0 && (v < FACTORY[f].min || v > FACTORY[f].max)) return ST_RANGE;
    mem->ram[c][n] = v;
    if (c == 0 && (n == 2 || n == 3)) stiffness_gains();
    return 0;
}

/* Sample k (1 ms apart) of the graph signal sig while the drive follows a 1000 r/min speed command
 * from sample 100 to 600: the speed settles with the position loop's time constant 1/Pr1.00 (0.1/s),
 * the torque command (0.1 %) follows the acceleration, the position deviation (pulses, 2^17 a turn)
 * is the speed over the loop gain. Signals 0 speed, 1 torque, 2 deviation, 3 position (pulses
 * from sample 100); the digital signals, 0 or 1: 16 servo on (as step, jog and Z-phase search left
 * it), 17 an alarm raised, 18 positioning complete (servo on, deviation within Pr4.31); 15 their
 * package, bit j the digital signal that the graph's digital items (command 10 mode 8) name j-th;
 * others stay 0.
 * The monitor (command 2 mode 3) shows the sample of this cycle that the clock has reached,
 * repeated every 1024 ms. */
static int step_servo;                     /* servo on, as step_command below leaves it */
static int32_t wave_sample(int sig, int k)
{
    double kp = (mem->ram[1][0] > 0 ? mem->ram[1][0] : 1) / 10.0, v = 0, a = 0, p = 0;
    int j, w = 0;
    if (sig == 15) {
        for (j = 0; j < 16; j++) if (graph_set[8][j] >= 16 && wave_sample(graph_set[8][j], k)) w |= 1 << j;
        return w;
    }
    for (j = 100; j <= k; j++) { a = ((j < 600 ? 1000.0 : 0.0) - v) * kp / 1000.0; v += a; p += v / 60000.0 * 131072.0; }
    switch (sig) {
    case 0: return (int32_t)v;
    case 1: return (int32_t)(a * 20.0);
    case 2: return (int32_t)(v / 60.0 * 131072.0 / kp);
    case 3: return (int32_t)p;
    case 16: return step_servo;
    case 17: return alarm_main != 0;
    case 18: a = v / 60.0 * 131072.0 / kp; return step_servo && (a < 0 ? -a : a) <= mem->ram[4][31];
    }
    return 0;
}

/* The auto tuning's trial record, 16-bit fields: 0 trial number, 1-3 settling time (ms from the
 * command's end until the position deviation stays within the in-position range Pr4.31; 1500, the
 * rest of the cycle less the positioning time, when it never does), 4 load factor (% mean torque),
 * 5 cycle (ms), 6 positioning time (ms), 8-9 command speed max/min, 10-11 motor speed max/min
 * (r/min), 12-13 torque max/min (%), 23-24 overshoot (pulses past the target, 2^17 a turn), from
 * one 2000 ms cycle of its motor model: a position command of 1000 r/min from 100 to 600 ms (50 ms
 * ramps), the position loop Pr1.00, the velocity loop Pr1.01 / Pr1.02 on the inertia ratio Pr0.04,
 * the torque filter Pr1.04 and limit Pr0.13, 0.3 ms of delay, driving a load of LOAD's inertia
 * ratio through a 150 Hz coupling; 16-19 the estimates of the load it drives, in the order the program
 * reads them (LOAD: inertia ratio %, unbalanced load %, dynamic friction %, viscous friction % at
 * 10000 r/min), n/(n+1) of the load's values after n trials; 22 the vibration count (none: 0);
 * 26-29 the estimated gains: those it runs with. */
static const int LOAD[4] = { 250, 2, 6, 8 };
#define TRIAL_DT 0.00002
static int clamp16(double v) { return v > 32767 ? 32767 : v < -32768 ? -32768 : (int)v; }
static void trial_result(uint8_t *out)
{
    const double Jm = MOT_CONST[0], Tr = MOT_CONST[1], JL = Jm * LOAD[0] / 100.0, mu = Jm * JL / (Jm + JL), wr = 6.2831853 * 150;
    const double Jest = Jm * (1 + mem->ram[0][4] / 100.0), Tlim = Tr * mem->ram[0][13] / 100.0, vcm = 1000 / 60.0 * 6.2831853, pul = 131072 / 6.2831853;
    double kp = mem->ram[1][0] / 10.0, wv = 6.2831853 * mem->ram[1][1] / 10.0, ti = (mem->ram[1][2] > 0 ? mem->ram[1][2] : 1) / 10000.0, tf = mem->ram[1][4] / 100000.0;
    double pc = 0, p = 0, v = 0, pl = 0, vl = 0, ig = 0, tq = 0, lag[16] = { 0 }, t, vc, e, T, f, vmax = 0, vmin = 0, tmax = 0, tmin = 0, sq = 0, os = 0;
    int k, nd = (int)(0.0003 / TRIAL_DT + 0.5), settle = -1;
    for (k = 0; k < (int)(1.9 / TRIAL_DT); k++) {                 /* from 100 ms on */
        t = k * TRIAL_DT;
        vc = t < 0.05 ? vcm * t / 0.05 : t < 0.45 ? vcm : t < 0.5 ? vcm * (0.5 - t) / 0.05 : 0;
        pc += vc * TRIAL_DT; e = pc - p;
        ig += (kp * e - v) * TRIAL_DT / ti;
        T = wv * Jest * (kp * e - v + ig);
        if (T > Tlim) T = Tlim;
        if (T < -Tlim) T = -Tlim;
        tq += (T - tq) * TRIAL_DT / (tf + TRIAL_DT);
        T = lag[k % nd]; lag[k % nd] = tq;                        /* the torque of 0.3 ms ago */
        f = wr * wr * mu * (p - pl) + 2 * 0.05 * wr * mu * (v - vl);
        v += (T - f) / Jm * TRIAL_DT; p += v * TRIAL_DT; vl += f / JL * TRIAL_DT; pl += vl * TRIAL_DT;
        if (v * 9.5493 > vmax) vmax = v * 9.5493;
        if (v * 9.5493 < vmin) vmin = v * 9.5493;
        if (T / Tr * 100 > tmax) tmax = T / Tr * 100;
        if (T / Tr * 100 < tmin) tmin = T / Tr * 100;
        sq += (T < 0 ? -T : T) / Tr * 100 * TRIAL_DT / 2.0;
        if (t >= 0.5) {
            if (-e * pul > os) os = -e * pul;
            if (e * pul > mem->ram[4][31] || -e * pul > mem->ram[4][31]) settle = -1; else if (settle < 0) settle = (int)((t - 0.5) * 1000);
        }
    }
    if (settle < 0) settle = 1500;
    put16(out, trials); put16(out + 2, settle); put16(out + 4, settle); put16(out + 6, settle);
    put16(out + 52, mem->ram[1][0]); put16(out + 54, mem->ram[1][1]); put16(out + 56, mem->ram[1][2]); put16(out + 58, mem->ram[1][4]);
    put16(out + 8, clamp16(sq)); put16(out + 10, 2000); put16(out + 12, 500);
    for (k = 0; k < 4; k++) put16(out + 32 + 2 * k, LOAD[k] * trials / (trials + 1));
    put16(out + 16, 1000); put16(out + 18, 0); put16(out + 20, clamp16(vmax)); put16(out + 22, clamp16(vmin)); put16(out + 24, clamp16(tmax)); put16(out + 26, clamp16(tmin));
    put16(out + 46, clamp16(os)); put16(out + 48, clamp16(os));
}

/* Real-time auto tuning (Pr0.02 not 0) sets the gains from the stiffness Pr0.03: the velocity loop
 * gain of this table (0.1 Hz), the position loop gain 16/9 of it (0.1/s), the velocity integration
 * time (0.1 ms) and torque filter time (0.01 ms) in inverse proportion, 210 and 84 at stiffness 13. */
static const int16_t STIFF_KV[32] = { 35, 41, 48, 56, 66, 77, 90, 105, 123, 144, 169, 197, 231, 270, 316, 370,
                                      432, 506, 592, 693, 810, 948, 1109, 1298, 1518, 1777, 2079, 2432, 2845, 3329, 3895, 4557 };
static void stiffness_gains(void)
{
    int kv = STIFF_KV[mem->ram[0][3] & 31];
    if (!mem->ram[0][2]) return;
    mem->ram[1][1] = kv; mem->ram[1][0] = kv * 16 / 9; mem->ram[1][2] = 210 * 270 / kv; mem->ram[1][4] = 84 * 270 / kv;
}

/* Step, jog and Z-phase search (command 6 mode 4). Request byte 0 is the action: 0 end (servo
 * off), 1 and 2 servo on, 3 CW and 5 CCW by the distance in bytes 2-5, 7 search the next Z-phase
 * (one every ZPHASE command units), 8 stop, 9 read; bytes 6-7 the speed (r/min). A move goes on
 * by 100 ms at its speed with each read, which reports it busy (status bit 8) until it ends; any
 * other action ends it. Reply bytes 2-13: the position, its highest and its lowest since power-on. */
#define ZPHASE 10000
static int32_t step_pos, step_max, step_min, step_left, step_speed;
static int step_servo;

static void step_command(const uint8_t *req, int n, uint8_t *out, int room, uint8_t *st)
{
    int act = n > 0 ? req[0] : 0, move = act == 3 || act == 5 || act == 7;
    int32_t d = (int32_t)((int64_t)step_speed * ZPHASE / 600);
    if (move && step_servo && n >= 8) {
        step_speed = req[6] | req[7] << 8;
        step_left = act == 7 ? ZPHASE - (step_pos % ZPHASE + ZPHASE) % ZPHASE : act == 3 ? -get32(req + 2) : get32(req + 2);
    }
    if (act == 0) step_servo = 0;
    if (act == 1 || act == 2) step_servo = 1;
    if (!move && act != 9) step_left = 0;
    if (act == 9 && step_left != 0) {
        if (d < 1) d = 1;
        d = step_left < 0 ? (step_left < -d ? -d : step_left) : (step_left > d ? d : step_left);
        step_pos += d; step_left -= d;
        if (step_pos > step_max) step_max = step_pos;
        if (step_pos < step_min) step_min = step_pos;
        if (step_left != 0) *st = 8;
    }
    if (room >= 14) { put32(out + 2, step_pos); put32(out + 6, step_max); put32(out + 10, step_min); }
}

/* Why the motor doesn't turn (command 9 mode 12): bit n-1 for factor n of TroubleShooting.XLS. 2 no
 * servo-on, while no step, jog or search holds the servo on; with the servo on and no move, 7 no
 * command pulse (position control), 10 small speed command (velocity), 12 small torque command
 * (torque); 4 torque limit, Pr0.13 at 0; 14 another factor, an alarm. */
static uint32_t not_turning(void)
{
    uint32_t f = 0;
    if (!step_servo) f |= 1u << 1;
    else if (!step_left) f |= 1u << (mem->ram[0][1] == 0 ? 6 : mem->ram[0][1] == 1 ? 9 : 11);
    if (mem->ram[0][13] == 0) f |= 1u << 3;
    if (alarm_main) f |= 1u << 13;
    return f;
}

/* Restart (command 1 mode 11, asked of the drive's CPUs 0 to 2): it waits for the parameters to
 * reach the EEPROM; 0.5 s after the next EEPROM write the drive goes away for 3 s and comes back
 * with its RAM loaded from the EEPROM, servo off, no execution right held and its start alarm. */
static double reboot_at;                  /* -1: asked, waiting for an EEPROM write */
static double now_s(void) { struct timespec t; clock_gettime(CLOCK_MONOTONIC, &t); return (double)t.tv_sec + t.tv_nsec / 1e9; }
static int away(void)
{
    if (reboot_at <= 0 || now_s() < reboot_at) return 0;
    if (now_s() < reboot_at + 3) return 1;
    reboot_at = 0;
    memcpy(mem->ram, mem->eep, sizeof mem->ram);
    lock_held = step_servo = 0; step_left = 0;
    start_alarm();
    return 0;
}

/* Analog input auto-adjust (command 1 mode 12, byte 1 the input; command 3 mode 0, byte 0 the
 * input): the input's offset parameter is set so that its idle voltage reads 0. Inputs 1-3 hold
 * these idle voltages; their offsets are Pr4.22 (0.359 mV a unit), Pr4.25 and Pr4.28 (5.86 mV). */
static const double AI_IDLE_V[3] = { 0.0251, -0.0123, 0.0176 }, AI_UNIT_V[3] = { 0.000359, 0.00586, 0.00586 };
static void ai_adjust(int ch)
{
    if (ch >= 0 && ch < 3) mem->ram[4][22 + 3 * ch] = (int32_t)(-AI_IDLE_V[ch] / AI_UNIT_V[ch] + (AI_IDLE_V[ch] > 0 ? -0.5 : 0.5));
}

/* The running block (command 3 mode 4, register 4416h): under block operation (Pr6.28) the drive
 * runs the blocks of its table (60.00-60.07, a command and a data word each) whose command is set,
 * one a second in turn; block 0 otherwise. */
static int running_block(void)
{
    int b[4], k = 0, i;
    for (i = 0; i < 4; i++) if (mem->ram[60][2 * i] != 0) b[k++] = i;
    return mem->ram[6][28] && k ? b[(int)now_s() % k] : 0;
}

/* The programmable monitor's memory (command 3 mode 4, kind 5, byte 0 its index): 0 the general
 * memory 0 (Pr60.15), 1-4 the program monitors 0-3: the running block, the motor's position and the
 * speed and torque of the monitor's speed cycle at the clock. */
static int32_t gp_memory(int i)
{
    int k = (int)(now_s() * 1000) % 1024;
    switch (i) {
    case 0: return mem->ram[60][15];
    case 1: return running_block();
    case 2: return step_pos;
    case 3: return wave_sample(0, k);
    case 4: return wave_sample(1, k);
    }
    return 0;
}

/* Deterioration diagnosis (command 3 mode 4, kind 9, byte 0 the address): 2-6 the inertia ratio (%, a
 * load of the motor's own inertia), torque command, speed, deviation of the speed cycle at the clock and
 * analog input 1 (mV, after its offset); 1 the condition: bit 0 the function on (Pr6.97 bit 1), bit k
 * a value 1+k outside the window of its upper and lower threshold parameters (6.80-6.89, SignMonitor.XLS) while it is on. */
static const uint8_t DIAG_LIMIT[5][4] = { { 6, 80, 6, 81 }, { 6, 82, 6, 83 }, { 6, 84, 6, 85 }, { 6, 86, 6, 87 }, { 6, 88, 6, 89 } };
static int32_t diagnosis(int a)
{
    int k = (int)(now_s() * 1000) % 1024, i;
    int32_t w = (mem->ram[6][97] >> 1) & 1, v, up, low;
    switch (a) {
    case 2: return LOAD[0];
    case 3: return wave_sample(1, k);
    case 4: return wave_sample(0, k);
    case 5: return wave_sample(2, k);
    case 6: return (int32_t)((AI_IDLE_V[0] + mem->ram[4][22] * AI_UNIT_V[0]) * 1000);
    case 1:
        for (i = 0; w && i < 5; i++) {
            v = diagnosis(i + 2); up = mem->ram[DIAG_LIMIT[i][0]][DIAG_LIMIT[i][1]]; low = mem->ram[DIAG_LIMIT[i][2]][DIAG_LIMIT[i][3]];
            if (up > low && (v > up || v < low)) w |= 2 << i;
        }
        return w;
    }
    return 0;
}

/* A frequency response measurement (command 10 mode 4, 7 bytes: kind << 4 | sampling, amplitude, offset,
 * points). The excitation steps between offset - amplitude and offset + amplitude by a 15-bit pseudo-random
 * sequence, one step a sample (servo period 125 us x (sampling + 1)). Kind 0 (velocity, r/min) answers the
 * motor speed of the velocity loop, a first-order lag at Pr1.01 (0.1 Hz); the torque kinds (0.05 % of the
 * rated torque) the speed of the motor driving a load of its own inertia with viscous friction (0.1 s).
 * Each sample is the speed (r/min) << 1 | the excitation's bit. Requests without amplitude keep the last. */
static void fft_start(const uint8_t *req)
{
    int k, kind = req[0] >> 4, lfsr = 0x7FFF, bit, pts = req[5] | req[6] << 8;
    double T = 0.000125 * ((req[0] & 15) + 1), amp = (int16_t)(req[1] | req[2] << 8), off = (int16_t)(req[3] | req[4] << 8);
    double u, w = 0, wc = 6.2831853 * (mem->ram[1][1] > 0 ? mem->ram[1][1] : 1) / 10.0;
    if (amp == 0) return;
    for (k = 0; k < pts && k < NFFT; k++) {
        bit = ((lfsr >> 14) ^ (lfsr >> 13)) & 1;
        lfsr = (lfsr << 1 | bit) & 0x7FFF;
        u = off + (bit ? amp : -amp);
        if (kind == 0) w += (u * 6.2831853 / 60 - w) * wc * T;                  /* w in rad/s */
        else w += (u / 2000 * MOT_CONST[1] / (2 * MOT_CONST[0]) - w / 0.1) * T;
        u = w * 60 / 6.2831853;
        fft_buf[k] = (int16_t)((int)(u > 16383 ? 16383 : u < -16383 ? -16383 : u) * 2 | bit);
    }
}

/* One command: req has n bytes, out gets len bytes (len >= 1, status last). */
static void drive_command(int mode, int cmd, const uint8_t *req, int n, uint8_t *out, int len)
{
    uint8_t st = 0;
    int i, k, room = len - 1;       /* payload bytes before the status */
    uint8_t r[64] = {0};
    memset(out, 0, (size_t)len);
#define REQ(i) ((i) < n ? req[i] : 0)
    switch (cmd) {
    case 0:                                  /* identification */
        switch (mode) {
        case 1: case 2: case 3: memcpy(out, VER[mode - 1], room < 2 ? room : 2); break;
        case 5: memcpy(out, AMP_MODEL, room < 12 ? room : 12); break;
        case 6: memcpy(out, MOT_MODEL, room < 12 ? room : 12); break;
        case 10: memcpy(out, AMP_SERIAL, room < 4 ? room : 4); if (second && room > 2) out[2]++; break;
        case 11: memcpy(out, MOT_SERIAL, room < 4 ? room : 4); break;
        case 12: r[0] = REQ(0); r[1] = REQ(1); ver_text((char *)r + 2, REQ(0), REQ(1)); memcpy(out, r, room < 8 ? room : 8); break;
        case 13: if (room >= 4 && REQ(0) < 2) memcpy(out, &MOT_CONST[REQ(0)], 4); break;
        }
        break;
    case 1:
        if (mode == 7) lock_held = REQ(0) != 0;           /* execution right: this program holds it */
        if (mode == 11 && REQ(0) == 2) reboot_at = -1;
        if (mode == 12) ai_adjust(REQ(1));
        /* mode 13, I/O separation: byte 0 answers the servo state, off */
        break;
    case 2:                                  /* monitors: the drive runs the speed cycle of wave_sample */
        switch (mode) {
        case 3:                                            /* 26 four-byte values, then the I/O bytes at 104 (inputs) and 112 (outputs) */
            if (room >= 134) {
                struct timespec t;
                clock_gettime(CLOCK_MONOTONIC, &t);
                i = (int)((t.tv_sec * 1000 + t.tv_nsec / 1000000) % 1024);
                put32(out, mem->ram[0][1]);                     /* 0 control mode, 1 speed command, 2 speed, 3 torque, 4 deviation, 5 position */
                put32(out + 4, i >= 100 && i < 600 ? 1000 : 0);
                put32(out + 8, wave_sample(0, i)); put32(out + 12, wave_sample(1, i)); put32(out + 16, wave_sample(2, i)); put32(out + 20, wave_sample(3, i));
                put32(out + 104, (int32_t)io_in); put32(out + 112, (int32_t)io_out);
            }
            break;
        case 4: if (room >= 26) { put32(out + 10, (int32_t)io_in); put32(out + 22, (int32_t)io_out); } break;
        case 5: st = 0x80; break;                          /* no pin conversion */
        case 7: if (room >= 5) { put32(out, (int32_t)io_in); out[4] = (uint8_t)mem->ram[0][1]; } break;
        case 8: if (room >= 7) { put32(out, (int32_t)io_out); out[5] = alarm_main; } break;
        }
        break;
    case 3:
        if (mode == 0) ai_adjust(REQ(0));
        if (mode == 4 && REQ(1) == 6 && (REQ(2) | REQ(3) << 8) == 0x4416 && room >= 3) put16(out + 1, running_block());
        if (mode == 4 && REQ(1) == 5 && room >= 5) put32(out + 1, gp_memory(REQ(0)));
        if (mode == 4 && REQ(1) == 9 && room >= 5) put32(out + 1, diagnosis(REQ(0)));
        if (mode == 13 && REQ(0) < 8) {                    /* extended status: index 1 reads, 2 stores */
            if (REQ(0) == 1) ext_status[1].value = mem->ram[6][47] & 1;   /* load mode: 2DOF control, bit 0 of Pr6.47 */
            if (REQ(0) == 2 || REQ(0) == 3) ext_status[REQ(0)].value = mem->ram[6][28];   /* block operation and its program: Pr6.28, off (no block program) from the factory */
            if (REQ(1) == 2) ext_status[REQ(0)].value = get32((const uint8_t[]){ REQ(2), REQ(3), REQ(4), REQ(5) });
            if (REQ(0) == 1 && REQ(1) == 2) { memcpy(mem->eep[32], mem->ram[32], (NCLASS - 32) * sizeof mem->ram[0]); eep_save(); }
            if (room >= 5) { out[0] = ext_status[REQ(0)].flag; put32(out + 1, ext_status[REQ(0)].value); }
        }
        break;
    case 6:
        if (mode == 4) step_command(req, n, out, room, &st);
        break;
    case 7:                                  /* parameters */
        switch (mode) {
        case 0: case 3: case 12:                           /* one value (12: the value at power-on) */
            if (room >= 4) put32(out, mode == 12 ? mem->eep[REQ(0)][REQ(1)] : mem->ram[REQ(0)][REQ(1)]);
            break;
        case 1: case 4: st = set_para(REQ(0), REQ(1), get32((const uint8_t[]){ REQ(2), REQ(3), REQ(4), REQ(5) })); break;
        case 6: case 9: if (room >= 16) put_attr(out, REQ(0), REQ(1)); break;
        case 7: case 10:                                   /* up to 8 attributes */
            for (i = 0; i < 8 && 16 * (i + 1) <= room; i++) put_attr(out + 16 * i, REQ(2 * i), REQ(2 * i + 1));
            break;
        case 8: case 11:                                   /* up to 8 values */
            for (i = 0; i < 8 && 6 * i + 5 < n; i++) st |= set_para(req[6 * i], req[6 * i + 1], get32(req + 6 * i + 2));
            break;
        case 13:                                           /* up to 8 power-on values */
            for (i = 0; i < 8 && 6 * (i + 1) <= room; i++) {
                uint8_t c = REQ(2 * i), no = REQ(2 * i + 1);
                out[6 * i] = c; out[6 * i + 1] = no;
                if (!(c == 0xFF && no == 0xFF)) put32(out + 6 * i + 2, mem->eep[c][no]);
            }
            break;
        case 2: memcpy(mem->eep, mem->ram, 16 * sizeof mem->ram[0]); eep_save(); break;        /* user classes */
        case 5: memcpy(mem->eep[16], mem->ram[16], (NCLASS - 16) * sizeof mem->ram[0]); eep_save(); break;
        case 15: mem->eep[REQ(0)][REQ(1)] = mem->ram[REQ(0)][REQ(1)]; eep_save(); break;
        }
        break;
    case 8:
        if (mode == 11 && !(st = set_para(REQ(0), REQ(1), get32((const uint8_t[]){ REQ(2), REQ(3), REQ(4), REQ(5) })))) { mem->eep[REQ(0)][REQ(1)] = mem->ram[REQ(0)][REQ(1)]; eep_save(); }
        break;
    case 9:                                  /* alarms */
        switch (mode) {
        case 0: if (room >= 1) out[0] = alarm_main; if (room >= 2) out[1] = alarm_sub; break;
        case 2: memcpy(out, history, room < 14 ? room : 14); break;
        case 3: memset(history, 0, sizeof history); memset(at_alarm[1], 0, sizeof at_alarm - sizeof at_alarm[0]); break;
        case 4: case 6: alarm_main = alarm_sub = 0; break;
        case 13: if (room >= 1) out[0] = (uint8_t)mem->ram[0][1]; if (room >= 2) out[1] = alarm_main; if (room >= 3) out[2] = alarm_sub; break;   /* control mode Pr0.01, alarm */
        case 12: if (room >= 4) put32(out, (int32_t)not_turning()); break;   /* why the motor doesn't turn */
        case 15:                                           /* data at alarm of entry REQ(1) (kinds 0 and 1): from byte 1, speed, torque, voltage (2 bytes each), temperature */
            if (REQ(0) < 2 && REQ(1) < 15 && room >= 8 && (REQ(1) ? history[REQ(1) - 1] : alarm_main)) {
                for (i = 0; i < 3; i++) put16(out + 1 + 2 * i, at_alarm[REQ(1)][i]);
                out[7] = (uint8_t)at_alarm[REQ(1)][3];
            }
            break;
        case 14:                                           /* alarm block: current alarm, bits, warning, 14 history records of 6 bytes from 39 */
            if (room >= 123) { out[0] = alarm_main; out[1] = alarm_sub; for (i = 0; i < 14; i++) out[39 + 6 * i] = history[i]; }
            break;
        }
        break;
    case 10:                                 /* auto tuning and graph */
        switch (mode) {
        case 0: break;                                     /* auto tuning: state 0, finished */
        case 2: memcpy(trigger, req, (size_t)(n < 8 ? n : 8)); break;
        case 9:                                            /* real-time auto tuning: request [measure mode, count, time (2), detection, level (2), 8 x (class, no)] */
            if (REQ(0) == 0) trials = 0; else if (trials < REQ(1)) trials++;   /* mode 0 restarts; measuring runs one more trial, up to the count */
            if (room < 96) break;
            trial_result(out);
            for (i = 0, k = 64; i < 8; i++)                                      /* 64: the values of the requested parameters */
                if (!(REQ(7 + 2 * i) == 0xFF && REQ(8 + 2 * i) == 0xFF)) { put32(out + k, mem->ram[REQ(7 + 2 * i)][REQ(8 + 2 * i)]); k += 4; }
            break;
        case 3: case 7: case 8: settings(graph_set[mode], sizeof graph_set[0], req, n, out, room); break;
        case 4: case 5: case 6:                            /* 1024 samples of channel REQ(1), block REQ(0) */
            if (mode == 4 && n == 7) { fft_start(req); break; }
            if (mode == 5 && n == 1) { out[0] = REQ(0); for (i = 0; i < 64 && 3 + 2 * i <= room && REQ(0) * 64 + i < NFFT; i++) put16(out + 1 + 2 * i, fft_buf[REQ(0) * 64 + i]); break; }   /* its page REQ(0) */
            if (room >= 2) { out[0] = REQ(0); out[1] = REQ(1); }
            for (i = 0; i < (mode == 4 ? 64 : 32) && 2 + (mode == 4 ? 2 : 4) * (i + 1) <= room; i++) {
                int32_t v = wave_sample(graph_set[7][REQ(1) & 3], REQ(0) * (mode == 4 ? 64 : 32) + i);
                if (mode == 4) put16(out + 2 + 2 * i, v); else put32(out + 2 + 4 * i, v);
            }
            break;
        }
        break;
    case 14:                                 /* positioning tables */
        switch (mode) {
        case 0: i = REQ(0) | REQ(1) << 8; if (i < NPOP) memcpy(out, pop_step[i], room < 11 ? room : 11); break;
        case 1: i = REQ(0) | REQ(1) << 8; if (i < NPOP) memcpy(pop_step[i], req + 2, n - 2 < 11 ? (n > 2 ? n - 2 : 0) : 11); break;
        case 2: out[0] = REQ(0); for (i = 0; i < 8 && 1 + 11 * (i + 1) <= room && REQ(0) * 8 + i < NPOP; i++) memcpy(out + 1 + 11 * i, pop_step[REQ(0) * 8 + i], 11); break;
        case 3: for (i = 0; i < 8 && 1 + 11 * (i + 1) <= n && REQ(0) * 8 + i < NPOP; i++) memcpy(pop_step[REQ(0) * 8 + i], req + 1 + 11 * i, 11); break;
        case 4: if (REQ(0) < NPOP && room >= 8) put_pop16(out, REQ(0)); break;
        case 5: if (REQ(0) < NPOP) pop16[REQ(0)] = (int16_t)(REQ(1) | REQ(2) << 8); break;
        case 6: out[0] = REQ(0); for (i = 0; i < 8 && 1 + 8 * (i + 1) <= room && REQ(0) * 8 + i < NPOP; i++) put_pop16(out + 1 + 8 * i, REQ(0) * 8 + i); break;
        case 7: for (i = 0; i < 8 && 1 + 2 * (i + 1) <= n && REQ(0) * 8 + i < NPOP; i++) pop16[REQ(0) * 8 + i] = (int16_t)(req[1 + 2 * i] | req[2 + 2 * i] << 8); break;
        case 8: if (REQ(0) < NPOP && room >= 14) put_pop32(out, REQ(0)); break;
        case 9: if (REQ(0) < NPOP) pop32[REQ(0)] = get32((const uint8_t[]){ REQ(1), REQ(2), REQ(3), REQ(4) }); break;
        case 10: out[0] = REQ(0); for (i = 0; i < 8 && 1 + 14 * (i + 1) <= room && REQ(0) * 8 + i < NPOP; i++) put_pop32(out + 1 + 14 * i, REQ(0) * 8 + i); break;
        case 11: for (i = 0; i < 8 && 1 + 4 * (i + 1) <= n && REQ(0) * 8 + i < NPOP; i++) pop32[REQ(0) * 8 + i] = get32(req + 1 + 4 * i); break;
        }
        break;
    case 15:
        if (mode == 12 && room >= 1) out[0] = (uint8_t)para_count(REQ(0));   /* parameters in a class */
        if (mode == 10 && room >= 33) out[32] = 2;                          /* RTEX command data: byte 32 the phase, INIT (no master) */
        break;
    }
    if (reboot_at < 0 && ((cmd == 7 && (mode == 2 || mode == 5 || mode == 15)) || (cmd == 8 && mode == 11))) reboot_at = now_s() + 0.5;
#undef REQ
    out[len - 1] = st;
}

/* ============ USB: PTUsbDrvIF.dll ============ */
#define USB_HANDLE ((intptr_t)0x5501)
static int usb_open;

/* The amp number the drive answers on: 0, or $PTDRIVE_USB_AMP (a value outside 0-255 puts no drive on USB). */
static int usb_amp(void) { const char *e = getenv("PTDRIVE_USB_AMP"); return e && *e ? atoi(e) : 0; }

/* The second drive: its own parameter memory, made at its first connect. */
#define USB_HANDLE2 ((intptr_t)0x5504)
static Mem *mem2;
static int usb_open2;
static int usb_amp2(void) { const char *e = getenv("PTDRIVE_USB_AMP2"); return e && *e ? atoi(e) : -1; }

uint32_t PTUDL_Connect(uint8_t ampNo, intptr_t *hAmp)
{
    if (!hAmp) return ER_BAD_PARAM;
    if (ampNo == usb_amp2() && ampNo != usb_amp()) {
        power_on();
        if (!mem2) { Mem *m = mem; second = 1; mem = NULL; powered = 0; power_on(); mem2 = mem; mem = m; second = 0; }
        usb_open2 = 1;
        *hAmp = USB_HANDLE2;
        return ER_OK;
    }
    if (ampNo != usb_amp()) return ER_AXIS_NOT_FOUND;  /* one drive, on one amp number */
    power_on();
    if (away()) return ER_AXIS_NOT_FOUND;
    usb_open = 1;
    *hAmp = USB_HANDLE;
    return ER_OK;
}

uint32_t PTUDL_Disconnect(intptr_t h)
{
    if (h == USB_HANDLE2 && usb_open2) { usb_open2 = 0; return ER_OK; }
    if (h != USB_HANDLE || !usb_open) return ER_INVALID_AMPHDL;
    usb_open = 0;
    return ER_OK;
}

uint32_t PTUDL_SetTimeout(intptr_t h, uint32_t t) { (void)t; return (h == USB_HANDLE && usb_open) || (h == USB_HANDLE2 && usb_open2) ? ER_OK : ER_INVALID_AMPHDL; }

static uint32_t packet(const uint8_t *snd, uint16_t sndSize, uint8_t *rcv, uint16_t rcvSize)
{
    if (!snd || !rcv || sndSize < 3 || rcvSize < 4 || snd[0] + 3 > sndSize) return ER_BAD_PARAM;
    if (snd[1] != 0 || away()) return ER_TIMEOUT;       /* only axis 0 answers, when it is there */
    memset(rcv, 0, rcvSize);
    rcv[0] = (uint8_t)(rcvSize - 3);
    rcv[1] = snd[1];
    rcv[2] = snd[2];
    drive_command(snd[2] >> 4, snd[2] & 15, snd + 3, snd[0], rcv + 3, rcvSize - 3);
    return ER_OK;
}

uint32_t PTUDL_SndCmdAndRcvRsp(intptr_t h, uint16_t sndSize, const uint8_t *snd, uint16_t rcvSize, uint8_t *rcv)
{
    if (h == USB_HANDLE2 && usb_open2) {
        Mem *m = mem;
        uint32_t r;
        mem = mem2; second = 1;
        r = packet(snd, sndSize, rcv, rcvSize);
        mem = m; second = 0;
        return r;
    }
    if (h != USB_HANDLE || !usb_open) return ER_INVALID_AMPHDL;
    return packet(snd, sndSize, rcv, rcvSize);
}

/* ============ Wi-Fi: PTWifiDrvIF.dll ============ */
#define WIFI_HANDLE ((intptr_t)0x5502)
static int wifi_open;

static const char *wifi_ip(void) { const char *e = getenv("PTDRIVE_WIFI_IP"); return e && *e ? e : "127.0.0.1"; }

uint32_t PTWDL_BroadCast(int32_t *ampSum) { if (!ampSum) return ER_BAD_PARAM; *ampSum = 1; return ER_OK; }

/* "ip,nickname,model,serial bytes,motor model,motor serial bytes,time-out,version##" */
uint32_t PTWDL_GetBroadData(char *info)
{
    char ver[8] = "";
    if (!info) return ER_BAD_PARAM;
    ver_text(ver, 0, 0);
    snprintf(info, 100, "%s,%s,%s,%d:%d:%d:%d,%s,%d:%d:%d:%d,%d,%s##", wifi_ip(), "", AMP_MODEL,
             AMP_SERIAL[0], AMP_SERIAL[1], AMP_SERIAL[2], AMP_SERIAL[3], MOT_MODEL,
             MOT_SERIAL[0], MOT_SERIAL[1], MOT_SERIAL[2], MOT_SERIAL[3], 60, ver);
    return ER_OK;
}

uint32_t PTWDL_Connect(char **ip, uint16_t port, intptr_t *hAmp)
{
    (void)port;
    if (!ip || !*ip || !hAmp) return ER_BAD_PARAM;
    if (strcmp(*ip, wifi_ip()) != 0) return 0xE0000009u;   /* IP address not found */
    power_on();
    wifi_open = 1;
    *hAmp = WIFI_HANDLE;
    return ER_OK;
}

uint32_t PTWDL_Disconnect(intptr_t h) { if (h != WIFI_HANDLE || !wifi_open) return ER_INVALID_AMPHDL; wifi_open = 0; return ER_OK; }
uint32_t PTWDL_SetTimeout(intptr_t h, uint32_t t) { (void)t; return h == WIFI_HANDLE && wifi_open ? ER_OK : ER_INVALID_AMPHDL; }

uint32_t PTWDL_SndCmdAndRcvRsp(intptr_t h, uint16_t sndSize, const uint8_t *snd, uint16_t rcvSize, uint8_t *rcv)
{
    if (h != WIFI_HANDLE || !wifi_open) return ER_INVALID_AMPHDL;
    return packet(snd, sndSize, rcv, rcvSize);
}

/* User data (PIN code, password) go to the drive as they are: this link has nothing to hide. */
uint32_t PTWDL_EncryUserdata(char **plain, uint16_t len, uint16_t flag, uint8_t *cipher)
{
    (void)flag;
    if (!plain || !*plain || !cipher) return ER_BAD_PARAM;
    memcpy(cipher, *plain, len);
    return ER_OK;
}

uint32_t PTWDL_DecryUserdata(const uint8_t *cipher, uint16_t len, uint8_t *plain)
{
    if (!cipher || !plain) return ER_BAD_PARAM;
    memcpy(plain, cipher, len);
    return ER_OK;
}

/* ============ RS-232: PTM.dll ============ */
#define PTM_VERSION 199        /* the version default.DEF5 expects ("DLL VERSION") */
#define PTM_OK 1
#define PTM_NG 0
static int ptm_port, ptm_baud, ptm_open;
static uint8_t ptm_block[300];   /* the block sent, until its reply is read */
static int ptm_reply_len = -1, ptm_axis, ptm_cmd, ptm_mode;

int32_t PTM_Version(char *v, char *r)
{
    if (v) snprintf(v, 256, "%d.%02d", PTM_VERSION / 100, PTM_VERSION % 100);
    if (r) snprintf(r, 256, "stand-in");
    return PTM_VERSION;
}
int16_t PTM_LogOn(int16_t on) { (void)on; return PTM_OK; }
int16_t PTM_Ping(int16_t i) { return i; }

static int drive_port(void) { const char *e = getenv("PTDRIVE_COM_PORT"); return e && *e ? atoi(e) : 1; }
static int drive_baud(void) { const char *e = getenv("PTDRIVE_BAUD"); return e && *e ? atoi(e) : 9600; }

/* Ports 1 to 4 exist and open; the drive listens on one of them at one baud rate. */
int32_t PTM_Open(int16_t port, int32_t baud)
{
    if (port < 1 || port > 4) return 0;
    power_on();
    ptm_port = port; ptm_baud = baud; ptm_open = 1; ptm_reply_len = -1;
    return 0x5503;
}
int16_t PTM_Close(int32_t *h) { if (!h || *h != 0x5503 || !ptm_open) return PTM_NG; ptm_open = 0; return PTM_OK; }
int16_t PTM_CloseAll(void) { ptm_open = 0; return PTM_OK; }
int32_t PTM_SetT1(int32_t h, int32_t t) { (void)h; (void)t; return PTM_OK; }
int32_t PTM_SetT2(int32_t h, int32_t t) { (void)h; (void)t; return PTM_OK; }
int16_t PTM_SetRty(int32_t h, int16_t t) { (void)h; (void)t; return PTM_OK; }
int16_t PTM_Clr(int32_t h) { (void)h; ptm_reply_len = -1; return PTM_OK; }

/* A block goes to the drive; the drive answers when it sits on this port at this baud rate.
 * It works on the block when its reply is read, at the length the reader asks. */
int16_t PTM_SndCmd2(int32_t h, int16_t axis, int16_t cmd, int16_t mode, const uint8_t *data, int16_t size)
{
    if (h != 0x5503 || !ptm_open || size < 0 || size > (int16_t)sizeof ptm_block || (size > 0 && !data)) return PTM_NG;
    ptm_reply_len = -1;
    if (ptm_port != drive_port() || ptm_baud != drive_baud() || axis != 0) return PTM_OK;   /* sent, no one answers */
    ptm_axis = axis; ptm_cmd = cmd; ptm_mode = mode;
    if (size > 0) memcpy(ptm_block, data, (size_t)size);
    ptm_reply_len = size;
    return PTM_OK;
}

/* The reply block: size is the length the reader expects (in) and gets (out). */
int16_t PTM_RcvCmd2(int32_t h, int16_t *axis, int16_t *cmd, int16_t *mode, uint8_t *data, int16_t *size)
{
    int len;
    if (h != 0x5503 || !ptm_open || !data || !size) return PTM_NG;
    if (ptm_reply_len < 0 || away()) return PTM_NG;       /* time-out */
    len = *size > 0 ? *size : 1;
    if (len > 256) len = 256;
    if (axis) *axis = (int16_t)ptm_axis;
    if (cmd) *cmd = (int16_t)ptm_cmd;
    if (mode) *mode = (int16_t)ptm_mode;
    /* read-only commands give the same reply again, so they are answered at the asked length */
    drive_command(ptm_mode, ptm_cmd, ptm_block, ptm_reply_len, data, len);
    *size = (int16_t)len;
    ptm_reply_len = -1;
    return PTM_OK;
}
