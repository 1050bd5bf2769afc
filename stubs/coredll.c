/* Stand-in for the device's kernel library (coredll), with the calls that lorsaRel and the
   Hardware replacement make. Each call that reaches the device is recorded as one line, appended
   to the file that COREDLL_LOG names, else written to stderr. */
#include <stdio.h>
#include <stdlib.h>
#include <stdint.h>
#include <string.h>
#include <time.h>

#define IOCTL_HAL_REBOOT 0x0101003C
#define KEYEVENTF_KEYUP 2

static void record(const char *format, int value) {
	const char *path = getenv("COREDLL_LOG");
	FILE *log = path ? fopen(path, "a") : stderr;
	if (log == NULL)
		return;
	fprintf(log, format, value);
	fputc('\n', log);
	if (log != stderr)
		fclose(log);
}

/* Only the reboot is known; a kernel refuses any other code. */
int KernelIoControl(int code, void *inBuf, int inSize, void *outBuf, int outSize, int *bytesReturned) {
	if (code != IOCTL_HAL_REBOOT)
		return 0;
	record("KernelIoControl reboot", 0);
	return 1;
}

/* MB_OK, MB_ICONHAND, MB_ICONQUESTION, MB_ICONEXCLAMATION and MB_ICONASTERISK beep. */
int MessageBeep(int type) {
	record("MessageBeep %d", type);
	return type == 0 || type == 0x10 || type == 0x20 || type == 0x30 || type == 0x40;
}

int GetTickCount(void) {
	struct timespec now;
	clock_gettime(CLOCK_BOOTTIME, &now);
	return (int)(uint32_t)(now.tv_sec * 1000 + now.tv_nsec / 1000000);
}

/* The whole SYSTEM_POWER_STATUS_EX, 24 bytes. Byte 0: mains (0 off, 1 on); byte 2: battery
   percent, 255 when unknown; every other field unknown (all ones). The status is always read
   anew, so update changes nothing here. */
int GetSystemPowerStatusEx(unsigned char *status, int update) {
	const char *acLine = getenv("COREDLL_ACLINE"), *battery = getenv("COREDLL_BATTERY");
	memset(status, 0xFF, 24);
	status[0] = acLine ? atoi(acLine) : 1;
	status[2] = battery ? atoi(battery) : 255;
	return 1;
}

void keybd_event(unsigned char key, unsigned char scan, unsigned int flags, unsigned int extraInfo) {
	record(flags & KEYEVENTF_KEYUP ? "keybd_event %d up" : "keybd_event %d down", key);
}
