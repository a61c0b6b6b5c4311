/* Stand-in for Windows' DIFxAPI.dll and SETUPAPI.DLL, which can't be had off Windows. Built as
   libDIFxAPI.so and libSETUPAPI.DLL.so beside the program. It keeps a driver store in the folder named
   by SCOUT_DRIVER_STORE (default /tmp/DriverStore): each package there is its INF copied as
   oemN.inf, and a package is known by its INF's content. Paths are read as Windows reads them:
   '\' as '/', and a name that differs only in case stands for the one that is there. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <dirent.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_ALREADY_EXISTS 183
#define ERROR_DRIVER_PACKAGE_NOT_IN_STORE 0xE0000302
#define MAX_PACKAGES 1000

static const char *store(void)
{
  const char *dir = getenv("SCOUT_DRIVER_STORE");
  return (dir && *dir) ? dir : "/tmp/DriverStore";
}

/* Copies a path, '\' read as '/', each part that isn't there taken as the entry of its folder that
   differs only in case. */
static void unix_path(const char *path, char *name)
{
  size_t i;
  char *part, *end;
  struct stat st;
  DIR *dir;
  struct dirent *e;

  for (i = 0; path[i] && i < 4095; i++)
    name[i] = (path[i] == '\\') ? '/' : path[i];
  name[i] = '\0';
  for (part = name; part; part = end ? end + 1 : NULL) {
    if ((end = strchr(part, '/')))
      *end = '\0';
    if (*part && stat(name, &st) != 0) {
      if (part > name)
        part[-1] = '\0';
      dir = opendir(part == name ? "." : (*name ? name : "/"));
      while (dir && (e = readdir(dir)))
        if (strcasecmp(e->d_name, part) == 0) {
          memcpy(part, e->d_name, strlen(part));
          break;
        }
      if (dir)
        closedir(dir);
      if (part > name)
        part[-1] = '/';
    }
    if (end)
      *end = '/';
  }
}

/* Reads a whole file; NULL when it can't be read. */
static char *read_all(const char *path, long *len)
{
  char name[4096];
  FILE *f;
  char *data;

  unix_path(path, name);
  if (!(f = fopen(name, "rb")))
    return NULL;
  fseek(f, 0, SEEK_END);
  *len = ftell(f);
  fseek(f, 0, SEEK_SET);
  data = malloc(*len + 1);
  if (fread(data, 1, *len, f) != (size_t)*len) {
    free(data);
    data = NULL;
  }
  fclose(f);
  return data;
}

static void store_inf(int n, char *out)
{
  sprintf(out, "%s/oem%d.inf", store(), n);
}

/* Looks for the store INF with the same content as data: 1 with its path in out, else 0. */
static int find(const char *data, long len, char *out)
{
  int n, found = 0;
  long l;
  char *d;

  for (n = 0; n < MAX_PACKAGES && !found; n++) {
    store_inf(n, out);
    if ((d = read_all(out, &l))) {
      found = (l == len && memcmp(d, data, len) == 0);
      free(d);
    }
  }
  return found;
}

/* Copies the source INF into the store as the first free oemN.inf, unless its content is there. */
static int add(const char *inf)
{
  char path[4096];
  struct stat st;
  long len;
  int n, result = ERROR_ALREADY_EXISTS;
  char *data = read_all(inf, &len);
  FILE *f;

  if (!data)
    return ERROR_FILE_NOT_FOUND;
  if (!find(data, len, path)) {
    mkdir(store(), 0755);
    for (n = 0; n < MAX_PACKAGES; n++) {
      store_inf(n, path);
      if (stat(path, &st) != 0)
        break;
    }
    f = fopen(path, "wb");
    result = (f && fwrite(data, 1, len, f) == (size_t)len) ? ERROR_SUCCESS : ERROR_FILE_NOT_FOUND;
    if (f)
      fclose(f);
  }
  free(data);
  return result;
}

unsigned int DriverPackagePreinstall(const char *inf, unsigned int flags)
{
  return add(inf);
}

unsigned int DriverPackageGetPath(const char *inf, char *dest, int *numChars)
{
  char path[4096];
  long len;
  int need, found;
  char *data = read_all(inf, &len);

  found = data && find(data, len, path);
  free(data);
  if (!found)
    return ERROR_DRIVER_PACKAGE_NOT_IN_STORE;
  need = (int)strlen(path) + 1;
  if (*numChars < need) {
    *numChars = need;
    return ERROR_INSUFFICIENT_BUFFER;
  }
  memcpy(dest, path, need);
  *numChars = need;
  return ERROR_SUCCESS;
}

unsigned int DriverPackageUninstall(const char *storeInf, unsigned int flags, void *info, int *needReboot)
{
  char name[4096];

  unix_path(storeInf, name);
  if (needReboot)
    *needReboot = 0;
  if (strncmp(name, store(), strlen(store())) != 0 || remove(name) != 0)
    return ERROR_DRIVER_PACKAGE_NOT_IN_STORE;
  return ERROR_SUCCESS;
}

int SetupCopyOEMInfA(const char *source, const char *mediaLocation, int mediaType, int copyStyle,
                     char *dest, int destSize, int requiredSize, char *destComponent)
{
  int err = add(source);
  return (err == ERROR_SUCCESS || err == ERROR_ALREADY_EXISTS) ? 1 : 0;
}
