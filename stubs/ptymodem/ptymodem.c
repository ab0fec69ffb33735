/*
 * Stand-in for the modem lines (DTR, RTS, ...) of a serial port, on the pty that stands for a
 * serial receipt printer. Mono's SerialPort sets DTR and RTS when it opens a port, and fails when
 * the kernel answers that a pty has no such lines (ENOTTY). Preloaded (LD_PRELOAD), this answers
 * those requests on a pty as a port would: the lines read as off, and setting them succeeds.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
	static int (*real_ioctl)(int, unsigned long, void *);
	va_list args;
	va_start(args, request);
	void *arg = va_arg(args, void *);
	va_end(args);
	if (!real_ioctl)
		real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
	int result = real_ioctl(fd, request, arg);
	if (result == -1 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
		if (request == TIOCMGET)
			*(int *)arg = 0;
		result = 0;
	}
	return result;
}
