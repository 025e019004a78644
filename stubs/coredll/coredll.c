/* Stand-in for coredll.dll, the Windows CE system library that the program calls.
 * It is the device's own system, so it is replaced here by this small native library,
 * mapped for Mono from both names the code uses (see src/App.config).
 * It answers from this machine: the device ID from its machine id, the memory figures
 * from the kernel, and local memory from mmap below 2 GB. */
#define _GNU_SOURCE
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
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

/* Each block is its own mapping below 2 GB (the callers read handles as Int32). Where the
 * headers have no MAP_32BIT (aarch64), an address hint below 2 GB is tried, checked, and
 * moved on by 1 MB whenever the kernel places the block elsewhere. A table of the live blocks
 * and their sizes tells a handed-out block from any other pointer. */
#define LMEM_ZEROINIT 0x40
#define ERROR_NOT_ENOUGH_MEMORY 8
#define ERROR_INVALID_HANDLE 6
#define LOW_LIMIT 0x80000000UL
#define HINT_STEP 0x100000UL

typedef struct { void *p; size_t size; } Block;
static Block *blocks;
static size_t live, room;

static void *map_low(size_t size)
{
#ifdef MAP_32BIT
    void *p = mmap(NULL, size, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_32BIT, -1, 0);
    return p == MAP_FAILED ? NULL : p;
#else
    static uintptr_t next = 0x10000000UL;
    for (size_t tries = 0; tries < LOW_LIMIT / HINT_STEP; tries++) {
        if (next < HINT_STEP || next + size > LOW_LIMIT) next = HINT_STEP;
        void *p = mmap((void *)next, size, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS, -1, 0);
        if (p != MAP_FAILED && (uintptr_t)p + size <= LOW_LIMIT) {
            uintptr_t page = (uintptr_t)sysconf(_SC_PAGESIZE);
            next = ((uintptr_t)p + size + page - 1) & ~(page - 1);
            return p;
        }
        if (p != MAP_FAILED) munmap(p, size);
        next += HINT_STEP;
    }
    return NULL;
#endif
}

static Block *find(void *mem)
{
    for (size_t i = 0; i < live; i++)
        if (blocks[i].p == mem) return &blocks[i];
    return NULL;
}

void *LocalAlloc(int flags, int bytes)
{
    (void)flags; /* mmap always gives zeroed memory */
    size_t size = bytes > 0 ? (size_t)bytes : 1;
    if (live == room) {
        size_t more_room = room ? room * 2 : 64;
        Block *more = realloc(blocks, more_room * sizeof *more);
        if (more == NULL) {
            errno = ERROR_NOT_ENOUGH_MEMORY;
            return NULL;
        }
        blocks = more;
        room = more_room;
    }
    void *p = map_low(size);
    if (p == NULL) {
        errno = ERROR_NOT_ENOUGH_MEMORY;
        return NULL;
    }
    blocks[live].p = p;
    blocks[live++].size = size;
    return p;
}

/* NULL when freed; the pointer itself, with ERROR_INVALID_HANDLE, when it is no live block. */
void *LocalFree(void *mem)
{
    if (mem == NULL) return NULL;
    Block *b = find(mem);
    if (b == NULL) {
        errno = ERROR_INVALID_HANDLE;
        return mem;
    }
    munmap(b->p, b->size);
    *b = blocks[--live];
    return NULL;
}

void *LocalReAlloc(void *mem, int bytes, int flags)
{
    (void)flags;
    Block *b = find(mem);
    if (b == NULL) {
        errno = ERROR_INVALID_HANDLE;
        return NULL;
    }
    size_t old = b->size;
    void *moved = LocalAlloc(LMEM_ZEROINIT, bytes);
    if (moved == NULL) return NULL;
    memcpy(moved, mem, old < (size_t)bytes ? old : (size_t)bytes);
    LocalFree(mem);
    return moved;
}
