/* Stands in for the modem lines of a serial port (LD_PRELOAD): TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC, refused by a pseudo-terminal, succeed. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <asm/ioctls.h>
int ioctl(int fd, unsigned long req, void *arg) {
  int r = ((int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl"))(fd, req, arg);
  if (r < 0 && errno == ENOTTY && (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
    if (req == TIOCMGET) *(int *)arg = 0;
    return 0;
  }
  return r;
}
