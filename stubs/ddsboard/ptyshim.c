/*
 * Stand-in for the modem lines of a USB serial adapter: an LD_PRELOAD shim. A pty refuses the
 * modem-line ioctls (TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC) with ENOTTY, so Mono's SerialPort.Open
 * fails on the socat pty of the DDS board stand-in. Here those calls succeed on a tty and keep
 * the line bits in memory; every other call goes to the real ioctl.
 * Build: gcc -shared -fPIC -o ptyshim.so ptyshim.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <unistd.h>
#include <sys/ioctl.h>

static int lines = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CAR;

int ioctl(int fd, unsigned long req, ...)
{
	static int (*real)(int, unsigned long, ...);
	va_list ap;
	void *arg;
	int r, *p;

	va_start(ap, req);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real)
		real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
	r = real(fd, req, arg);
	if (r != -1 || errno != ENOTTY || !arg || !isatty(fd))
		return r;
	p = arg;
	switch (req) {
	case TIOCMGET: *p = lines; return 0;
	case TIOCMSET: lines = *p; return 0;
	case TIOCMBIS: lines |= *p; return 0;
	case TIOCMBIC: lines &= ~*p; return 0;
	}
	errno = ENOTTY;
	return r;
}
