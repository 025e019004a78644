/* Stand-in for coredll.dll, the Windows CE system library that the program calls.
 * It is the device's own system, so it is replaced here by this small native library,
 * mapped for Mono from both names the code uses (see src/App.config).
 * It answers from this machine: the device ID from its machine id, the memory figures
 * from the kernel, and local memory from mmap below 2 GB (the callers read handles as Int32). */
#define _GNU_SOURCE
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/mman.h>
#include <unistd.h>

#define IOCTL_HAL_GET_DEVICEID 0x01010054
#define ERROR_NOT_SUPPORTED 50
#define ERROR_INSUFFICIENT_BUFFER 122
#define PRESET_ID_BYTES 10
#define PLATFORM_ID_BYTES 6
#define DEVICE_ID_HEADER 20

static int32_t cap(unsigned long long v)
{
    return v > INT32_MAX ? INT32_MAX : (int32_t)v;
}

/* The machine id's 32 hex digits give the 16 bytes of the preset and platform IDs. */
static void machine_id(unsigned char *out, int n)
{
    char text[64] = {0};
    FILE *f = fopen("/etc/machine-id", "r");
    if (f == NULL) f = fopen("/var/lib/dbus/machine-id", "r");
    if (f != NULL) {
        if (fgets(text, sizeof text, f) == NULL) text[0] = 0;
        fclose(f);
    }
    for (int i = 0; i < n; i++) {
        unsigned int b = 0;
        if (sscanf(text + 2 * i, "%2x", &b) != 1) b = 0;
        out[i] = (unsigned char)b;
    }
}

int KernelIoControl(int code, void *in, int in_size, unsigned char *out, int out_size, int *returned)
{
    int32_t header[5] = {DEVICE_ID_HEADER + PRESET_ID_BYTES + PLATFORM_ID_BYTES,
                         DEVICE_ID_HEADER, PRESET_ID_BYTES,
                         DEVICE_ID_HEADER + PRESET_ID_BYTES, PLATFORM_ID_BYTES};
    (void)in; (void)in_size;
    if (code != IOCTL_HAL_GET_DEVICEID) {
        errno = ERROR_NOT_SUPPORTED;
        return 0;
    }
    if (out == NULL || out_size < header[0]) {
        if (out != NULL && out_size >= 4) memcpy(out, &header[0], 4);
        errno = ERROR_INSUFFICIENT_BUFFER;
        return 0;
    }
    memcpy(out, header, sizeof header);
    machine_id(out + DEVICE_ID_HEADER, PRESET_ID_BYTES + PLATFORM_ID_BYTES);
    if (returned != NULL) *returned = header[0];
    return 1;
}

/* Reads one "Name: value kB" line of /proc/meminfo, in bytes. */
static unsigned long long meminfo(const char *name)
{
    char line[256];
    unsigned long long kb = 0;
    size_t len = strlen(name);
    FILE *f = fopen("/proc/meminfo", "r");
    if (f == NULL) return 0;
    while (fgets(line, sizeof line, f) != NULL) {
        if (strncmp(line, name, len) == 0 && line[len] == ':') {
            sscanf(line + len + 1, "%llu", &kb);
            break;
        }
    }
    fclose(f);
    return kb * 1024ULL;
}

typedef struct {
    int32_t dwLength, dwMemoryLoad, dwTotalPhys, dwAvailPhys,
            dwTotalPageFile, dwAvailPageFile, dwTotalVirtual, dwAvailVirtual;
} MEMORYSTATUS;

void GlobalMemoryStatus(MEMORYSTATUS *ms)
{
    unsigned long long total = meminfo("MemTotal"), avail = meminfo("MemAvailable");
    ms->dwLength = sizeof *ms;
    ms->dwMemoryLoad = total ? (int32_t)(100 - avail * 100 / total) : 0;
    ms->dwTotalPhys = cap(total);
    ms->dwAvailPhys = cap(avail);
    ms->dwTotalPageFile = cap(meminfo("SwapTotal"));
    ms->dwAvailPageFile = cap(meminfo("SwapFree"));
    ms->dwTotalVirtual = cap(meminfo("VmallocTotal"));
    ms->dwAvailVirtual = cap(meminfo("VmallocTotal") - meminfo("VmallocUsed"));
}

int GetSystemMemoryDivision(int *store_pages, int *ram_pages, int *page_size)
{
    long size = sysconf(_SC_PAGESIZE);
    *page_size = (int)size;
    *ram_pages = cap(meminfo("MemTotal") / (unsigned long long)size);
    *store_pages = 0;
    return 1;
}

/* Each block is its own mapping below 2 GB, its size kept in the 16 bytes before it. */
#define LMEM_ZEROINIT 0x40

void *LocalAlloc(int flags, int bytes)
{
    (void)flags; /* mmap always gives zeroed memory */
    size_t size = (size_t)(bytes < 0 ? 0 : bytes) + 16;
    unsigned char *p = mmap(NULL, size, PROT_READ | PROT_WRITE,
                            MAP_PRIVATE | MAP_ANONYMOUS | MAP_32BIT, -1, 0);
    if (p == MAP_FAILED) {
        errno = 8; /* ERROR_NOT_ENOUGH_MEMORY */
        return NULL;
    }
    memcpy(p, &size, sizeof size);
    return p + 16;
}

void *LocalFree(void *mem)
{
    if (mem == NULL) return NULL;
    unsigned char *p = (unsigned char *)mem - 16;
    size_t size;
    memcpy(&size, p, sizeof size);
    return munmap(p, size) == 0 ? NULL : mem;
}

void *LocalReAlloc(void *mem, long long bytes, long long flags)
{
    (void)flags;
    if (mem == NULL) return NULL;
    size_t old;
    memcpy(&old, (unsigned char *)mem - 16, sizeof old);
    void *moved = LocalAlloc(LMEM_ZEROINIT, (int)bytes);
    if (moved == NULL) return NULL;
    size_t keep = old - 16 < (size_t)bytes ? old - 16 : (size_t)bytes;
    memcpy(moved, mem, keep);
    LocalFree(mem);
    return moved;
}
