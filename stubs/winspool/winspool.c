/* Stand-in for the Windows spooler's raw printing calls (winspool.drv), which Mono resolves to
 * libwinspool.drv.so beside the exe: each document's bytes go to the CUPS queue of the printer's
 * name as a raw job ("lp -d NAME -o raw FILE").
 * Build: gcc -shared -fPIC -o libwinspool.drv.so winspool.c */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <spawn.h>
#include <sys/wait.h>

extern char **environ;

typedef struct { char name[256]; char path[64]; FILE *file; } printer_t;

int OpenPrinterA(const char *name, void **handle, void *defaults)
{
    printer_t *p = calloc(1, sizeof *p);
    if (!p || !name) { free(p); return 0; }
    strncpy(p->name, name, sizeof p->name - 1);
    *handle = p;
    return 1;
}

int StartDocPrinterA(void *handle, int level, void *docInfo)
{
    printer_t *p = handle;
    strcpy(p->path, "/tmp/winspool-XXXXXX");
    int fd = mkstemp(p->path);
    if (fd < 0) return 0;
    p->file = fdopen(fd, "wb");
    return p->file != NULL;
}

int StartPagePrinter(void *handle) { return 1; }
int EndPagePrinter(void *handle) { return 1; }

int WritePrinter(void *handle, const void *bytes, int count, int *written)
{
    printer_t *p = handle;
    *written = p->file ? (int)fwrite(bytes, 1, count, p->file) : 0;
    return *written == count;
}

int EndDocPrinter(void *handle)
{
    printer_t *p = handle;
    if (!p->file) return 0;
    fclose(p->file);
    p->file = NULL;
    char *argv[] = { "lp", "-s", "-d", p->name, "-o", "raw", p->path, NULL };
    pid_t pid;
    int status = -1;
    if (posix_spawnp(&pid, "lp", NULL, NULL, argv, environ) == 0)
        waitpid(pid, &status, 0);
    unlink(p->path);
    return status == 0;
}

int ClosePrinter(void *handle)
{
    printer_t *p = handle;
    if (p && p->file) fclose(p->file);
    free(p);
    return 1;
}
