/* Stand-in for Windows' Fusion.dll, for FusionInstall off Windows. Built with gcc as libFusion.so
 * beside netDeploy.dll, where Mono loads it for DllImport("Fusion.dll"). CreateAssemblyCache gives
 * an object whose vtable follows IAssemblyCache as FusionInstall.cs declares it. InstallAssembly
 * and UninstallAssembly hand on to Mono's GAC through gacutil; the rest return E_NOTIMPL. */
#include <stdint.h>
#include <string.h>
#include <stdlib.h>
#include <unistd.h>
#include <sys/wait.h>

#define S_OK 0
#define E_NOTIMPL ((int32_t)0x80004001)
#define E_NOINTERFACE ((int32_t)0x80004002)
#define E_FAIL ((int32_t)0x80004005)

typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
static const GUID IID_IUnknown = {0x00000000, 0x0000, 0x0000, {0xc0, 0, 0, 0, 0, 0, 0, 0x46}};
static const GUID IID_IAssemblyCache = {0xe707dcde, 0xd1cd, 0x11d2, {0xba, 0xb9, 0x00, 0xc0, 0x4f, 0x8e, 0xce, 0xae}};

typedef struct AssemblyCache AssemblyCache;
typedef struct {
    int32_t (*QueryInterface)(AssemblyCache *, const GUID *, void **);
    uint32_t (*AddRef)(AssemblyCache *);
    uint32_t (*Release)(AssemblyCache *);
    int32_t (*UninstallAssembly)(AssemblyCache *, uint32_t, const uint16_t *, void *, uint32_t *);
    int32_t (*QueryAssemblyInfo)(AssemblyCache *, uint32_t, const uint16_t *, void *);
    int32_t (*CreateAssemblyCacheItem)(AssemblyCache *, uint32_t, void *, void **, const uint16_t *);
    int32_t (*CreateAssemblyScavenger)(AssemblyCache *, void **);
    int32_t (*InstallAssembly)(AssemblyCache *, uint32_t, const uint16_t *, void *);
} AssemblyCacheVtbl;
struct AssemblyCache { const AssemblyCacheVtbl *vtbl; uint32_t refs; };

/* UTF-16 from the caller to a UTF-8 argument for gacutil. */
static char *to_utf8(const uint16_t *s)
{
    size_t n = 0, o = 0;
    while (s[n]) n++;
    char *out = malloc(n * 3 + 1);
    for (size_t i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xd800 && c < 0xdc00 && s[i + 1] >= 0xdc00 && s[i + 1] < 0xe000)
            c = 0x10000 + ((c - 0xd800) << 10) + (s[++i] - 0xdc00);
        if (c < 0x80) out[o++] = (char)c;
        else if (c < 0x800) { out[o++] = 0xc0 | c >> 6; out[o++] = 0x80 | (c & 0x3f); }
        else if (c < 0x10000) { out[o++] = 0xe0 | c >> 12; out[o++] = 0x80 | (c >> 6 & 0x3f); out[o++] = 0x80 | (c & 0x3f); }
        else { out[o++] = 0xf0 | c >> 18; out[o++] = 0x80 | (c >> 12 & 0x3f); out[o++] = 0x80 | (c >> 6 & 0x3f); out[o++] = 0x80 | (c & 0x3f); }
    }
    out[o] = 0;
    return out;
}

/* Runs "gacutil OPTION ARG" without a shell; gives its exit status and its output in out. */
static int gacutil(const char *option, const uint16_t *arg, char *out, size_t size)
{
    int fds[2], status = -1;
    size_t len = 0;
    ssize_t got;
    char *a = to_utf8(arg);
    if (pipe(fds) == 0) {
        pid_t pid = fork();
        if (pid == 0) {
            dup2(fds[1], 1);
            dup2(fds[1], 2);
            close(fds[0]);
            execlp("gacutil", "gacutil", option, a, (char *)NULL);
            _exit(127);
        }
        close(fds[1]);
        while ((got = read(fds[0], out + len, size - 1 - len)) > 0)
            len = len + got < size - 1 ? len + got : 0; /* past the buffer, keep only the tail */
        close(fds[0]);
        if (pid < 0 || waitpid(pid, &status, 0) < 0 || !WIFEXITED(status)) status = -1;
        else status = WEXITSTATUS(status);
    }
    out[len] = 0;
    free(a);
    return status;
}

static int32_t QueryInterface(AssemblyCache *self, const GUID *riid, void **ppv)
{
    if (memcmp(riid, &IID_IUnknown, sizeof(GUID)) && memcmp(riid, &IID_IAssemblyCache, sizeof(GUID))) {
        *ppv = NULL;
        return E_NOINTERFACE;
    }
    *ppv = self;
    self->refs++;
    return S_OK;
}

static uint32_t AddRef(AssemblyCache *self) { return ++self->refs; }

static uint32_t Release(AssemblyCache *self)
{
    uint32_t refs = --self->refs;
    if (refs == 0) free(self);
    return refs;
}

static int32_t UninstallAssembly(AssemblyCache *self, uint32_t flags, const uint16_t *name, void *reserved, uint32_t *disposition)
{
    char out[8192];
    const char *count;
    /* gacutil -u exits 0 even when nothing matched, so the count it prints decides. */
    int status = gacutil("-u", name, out, sizeof out);
    if (disposition) *disposition = 0;
    count = strstr(out, "Assemblies uninstalled = ");
    if (status != 0 || count == NULL || atoi(count + strlen("Assemblies uninstalled = ")) < 1) return E_FAIL;
    return S_OK;
}

static int32_t QueryAssemblyInfo(AssemblyCache *self, uint32_t flags, const uint16_t *name, void *info) { return E_NOTIMPL; }

static int32_t CreateAssemblyCacheItem(AssemblyCache *self, uint32_t flags, void *reserved, void **item, const uint16_t *name) { return E_NOTIMPL; }

static int32_t CreateAssemblyScavenger(AssemblyCache *self, void **scavenger) { return E_NOTIMPL; }

static int32_t InstallAssembly(AssemblyCache *self, uint32_t flags, const uint16_t *path, void *reserved)
{
    char out[8192];
    return gacutil("-i", path, out, sizeof out) == 0 ? S_OK : E_FAIL;
}

static const AssemblyCacheVtbl vtbl = {
    QueryInterface, AddRef, Release, UninstallAssembly, QueryAssemblyInfo,
    CreateAssemblyCacheItem, CreateAssemblyScavenger, InstallAssembly
};

int32_t CreateAssemblyCache(AssemblyCache **ppAsmCache, uint32_t dwReserved)
{
    AssemblyCache *cache = malloc(sizeof *cache);
    cache->vtbl = &vtbl;
    cache->refs = 1;
    *ppAsmCache = cache;
    return S_OK;
}
