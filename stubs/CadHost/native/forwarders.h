/* Shared by the native stand-ins of the hosts' modules (the map add-on's engine, the add-ons' .arx
   modules, Windows libraries): each exported entry forwards to a function pointer that the managed
   stand-in of its program registers through Host_Register. On the first call of an entry not yet
   registered, the library loads HOST_ASSEMBLY from its own folder into the caller's application
   domain and runs HOST_NAMESPACE.NativeBridge.Register (through the runtime's embedding API), so a
   program that never started the host still finds the stand-in. An entry left unregistered calls the
   registered "missing" handler, which throws EntryPointNotFoundException. Portable C: gcc builds it
   on any architecture. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <string.h>

#define EXPORT __attribute__((visibility("default")))

struct entry { const char* name; void** slot; };
static void (*missing)(const char*);
static int booted;

static void boot(void)
{
    Dl_info self;
    char path[4096];
    char* slash;
    void* assembly;
    void* klass;
    void* method;
    void* exception = 0;
    void* (*domain_get)(void) = (void* (*)(void))dlsym(RTLD_DEFAULT, "mono_domain_get");
    void* (*assembly_open)(void*, const char*) = (void* (*)(void*, const char*))dlsym(RTLD_DEFAULT, "mono_domain_assembly_open");
    void* (*assembly_image)(void*) = (void* (*)(void*))dlsym(RTLD_DEFAULT, "mono_assembly_get_image");
    void* (*class_from_name)(void*, const char*, const char*) = (void* (*)(void*, const char*, const char*))dlsym(RTLD_DEFAULT, "mono_class_from_name");
    void* (*method_from_name)(void*, const char*, int) = (void* (*)(void*, const char*, int))dlsym(RTLD_DEFAULT, "mono_class_get_method_from_name");
    void* (*runtime_invoke)(void*, void*, void**, void**) = (void* (*)(void*, void*, void**, void**))dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
    if (booted)
        return;
    booted = 1;
    if (!domain_get || !assembly_open || !assembly_image || !class_from_name || !method_from_name || !runtime_invoke || !dladdr((void*)boot, &self))
        return;
    snprintf(path, sizeof path - 64, "%s", self.dli_fname);
    slash = strrchr(path, '/');
    strcpy(slash ? slash + 1 : path, HOST_ASSEMBLY);
    assembly = assembly_open(domain_get(), path);
    klass = assembly ? class_from_name(assembly_image(assembly), HOST_NAMESPACE, "NativeBridge") : 0;
    method = klass ? method_from_name(klass, "Register", 0) : 0;
    if (method)
        runtime_invoke(method, 0, 0, &exception);
    else
        fprintf(stderr, "%s: no %s.NativeBridge.Register\n", path, HOST_NAMESPACE);
}

static struct entry* entries(void);

/* Called by the managed stand-in with each implementation (and "missing" with its handler). */
EXPORT void Host_Register(const char* name, void* function)
{
    struct entry* e;
    if (!strcmp(name, "missing")) {
        missing = (void (*)(const char*))function;
        return;
    }
    for (e = entries(); e->name; e++)
        if (!strcmp(e->name, name)) {
            *e->slot = function;
            return;
        }
}

static void resolve(void** slot, const char* name)
{
    boot();
    if (!*slot && missing)
        missing(name);
    if (!*slot)
        fprintf(stderr, "native stand-in: %s is not implemented\n", name);
}

#define DECLARE_RETURNING(type, name, params, args) \
    static type (*p_##name) params; \
    EXPORT type name params { if (!p_##name) resolve((void**)&p_##name, #name); if (!p_##name) return (type)0; return p_##name args; }
#define DECLARE_VOID(type, name, params, args) \
    static void (*p_##name) params; \
    EXPORT void name params { if (!p_##name) resolve((void**)&p_##name, #name); if (p_##name) p_##name args; }
#define ROW(type, name, params, args) { #name, (void**)&p_##name },

#define FORWARDERS(LIST) \
    LIST(DECLARE_RETURNING, DECLARE_VOID) \
    static struct entry table[] = { LIST(ROW, ROW) { 0, 0 } }; \
    static struct entry* entries(void) { return table; }
