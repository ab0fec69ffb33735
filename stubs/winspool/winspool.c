/*
 * Stand-in for the Windows spooler (winspool.drv) and its printer, for the seven entry points that
 * GalreNia.vb declares. Mono finds it beside the program as libwinspool.drv.so. A printer is a file
 * named after it, with ".prn" added, in the folder that WINSPOOL_DIR names; each document's bytes
 * are appended to it. When the folder is not set or can't be written, OpenPrinterA fails with errno
 * set, which the program reads as Err.LastDllError. Mono passes ANSI strings as UTF-8; WritePrinter
 * turns its data back into the Windows-1252 bytes that Windows would pass, one byte a character.
 */
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <unistd.h>

/* Windows-1252 bytes 0x80 to 0x9F; the rest of its first 256 code points are Latin-1's. */
static const uint16_t cp1252_high[32] = {
	0x20AC, 0x0081, 0x201A, 0x0192, 0x201E, 0x2026, 0x2020, 0x2021, 0x02C6, 0x2030, 0x0160, 0x2039, 0x0152, 0x008D, 0x017D, 0x008F,
	0x0090, 0x2018, 0x2019, 0x201C, 0x201D, 0x2022, 0x2013, 0x2014, 0x02DC, 0x2122, 0x0161, 0x203A, 0x0153, 0x009D, 0x017E, 0x0178};

static unsigned char to_cp1252(uint32_t code)
{
	for (int i = 0; i < 32; i++)
		if (cp1252_high[i] == code)
			return (unsigned char)(0x80 + i);
	return code < 0x80 || (code >= 0xA0 && code <= 0xFF) ? (unsigned char)code : '?';
}

int32_t OpenPrinterA(const char *name, int32_t *handle, int32_t defaults)
{
	const char *dir = getenv("WINSPOOL_DIR");
	char path[PATH_MAX];
	(void)defaults;
	if (dir == NULL || *dir == '\0') {
		errno = ENOENT;
		return 0;
	}
	snprintf(path, sizeof path, "%s/%s.prn", dir, name ? name : "");
	*handle = open(path, O_WRONLY | O_APPEND | O_CREAT, 0644);
	return *handle >= 0;
}

int32_t StartDocPrinterA(int32_t printer, int32_t level, void *doc_info)
{
	(void)level;
	(void)doc_info;
	return printer >= 0;
}

int32_t StartPagePrinter(int32_t printer)
{
	return printer >= 0;
}

/* count is the number of characters of data, which arrives as UTF-8. */
int32_t WritePrinter(int32_t printer, const unsigned char *data, int32_t count, int32_t *written)
{
	unsigned char *bytes = malloc(count > 0 ? count : 1);
	int32_t n;
	for (n = 0; n < count; n++) {
		uint32_t code = *data++;
		int more = code >= 0xF0 ? 3 : code >= 0xE0 ? 2 : code >= 0xC0 ? 1 : 0;
		code &= more ? 0x3F >> more : 0xFF;
		while (more--)
			code = (code << 6) | (*data++ & 0x3F);
		bytes[n] = to_cp1252(code);
	}
	*written = (int32_t)write(printer, bytes, n);
	free(bytes);
	return *written == n;
}

int32_t EndPagePrinter(int32_t printer)
{
	return printer >= 0;
}

int32_t EndDocPrinter(int32_t printer)
{
	return printer >= 0;
}

int32_t ClosePrinter(int32_t printer)
{
	return close(printer) == 0;
}
