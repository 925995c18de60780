/* Stand-in for the four kernel32 functions that CArtCam imports (LoadLibrary, GetProcAddress,
 * FreeLibrary, GetLastError), over dlopen/dlsym/dlclose. A library name is looked for in the
 * program's folder (the folder of this file) first, as Windows does, then by the usual search.
 * Mapped to kernel32.dll by the dllmap in src/App.config. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <string.h>

static int last_error;

void *LoadLibrary(const char *name)
{
    Dl_info info;
    char path[4096];
    void *h = NULL;
    if (name == NULL) { last_error = 87; return NULL; }
    if (strchr(name, '/') == NULL && dladdr((void *)LoadLibrary, &info) && info.dli_fname) {
        const char *slash = strrchr(info.dli_fname, '/');
        if (slash) {
            snprintf(path, sizeof path, "%.*s/%s", (int)(slash - info.dli_fname), info.dli_fname, name);
            h = dlopen(path, RTLD_NOW | RTLD_LOCAL);
        }
    }
    if (h == NULL) h = dlopen(name, RTLD_NOW | RTLD_LOCAL);
    last_error = h ? 0 : 126; /* ERROR_MOD_NOT_FOUND */
    return h;
}

void *GetProcAddress(void *module, const char *proc)
{
    void *p = module ? dlsym(module, proc) : NULL;
    last_error = p ? 0 : 127; /* ERROR_PROC_NOT_FOUND */
    return p;
}

int FreeLibrary(void *module)
{
    return module != NULL && dlclose(module) == 0;
}

int GetLastError(void)
{
    return last_error;
}
