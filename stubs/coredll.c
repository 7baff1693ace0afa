/* Stand-in for coredll.dll, the Windows CE system library that the game calls through Declare
 * statements. The handheld and its OS are not rebuilt here: this holds only the functions the game
 * calls, so that its own code runs under Mono on Linux. Built into libcoredll.so beside the
 * program, where Mono finds it; App.config maps the CoreDll.dll spelling to it. */
#include <iconv.h>
#include <spawn.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

/* The device owner's name is read from this environment variable. */
#define OWNER_VARIABLE "CLAY_PIGEON_OWNER"
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_PARAMETER 87
#define ERROR_MORE_DATA 234
#define REG_SZ 1
#define OWNER_KEY 1

extern char **environ;

typedef struct {
    intptr_t hProcess;
    intptr_t hThread;
    int32_t ProcessId;
    int32_t ThreadId;
} ProcessInfo;

/* Copies a device path, turning its '\' separators into '/'. */
static void to_local_path(const char *devicePath, char *localPath, size_t size)
{
    size_t i;
    for (i = 0; devicePath[i] != '\0' && i + 1 < size; i++)
        localPath[i] = devicePath[i] == '\\' ? '/' : devicePath[i];
    localPath[i] = '\0';
}

/* Plays nothing: reports the sound asked for on stderr and succeeds only when its file exists.
 * As on the device, a name with no extension is taken as a .wav file. */
int PlaySound(const char *sound, void *module, int flags)
{
    char path[4096];
    struct stat info;
    const char *name;
    int found;

    if (sound == NULL)
        return 0;
    to_local_path(sound, path, sizeof path - 4);
    name = strrchr(path, '/');
    if (strchr(name != NULL ? name : path, '.') == NULL)
        strcat(path, ".wav");
    found = stat(path, &info) == 0 && S_ISREG(info.st_mode);
    fprintf(stderr, "PlaySound: %s%s\n", path, found ? "" : " (not found)");
    return found;
}

/* Only the owner key is served, and only while the owner is set: otherwise the answer is the
 * device's own for an owner that was never entered. */
int RegOpenKeyExW(int key, const char *subKey, int options, int access, int *result)
{
    if (getenv(OWNER_VARIABLE) == NULL)
        return ERROR_INVALID_PARAMETER;
    while (*subKey == '\\')
        subKey++;
    if (strcasecmp(subKey, "ControlPanel\\Owner") != 0)
        return ERROR_FILE_NOT_FOUND;
    *result = OWNER_KEY;
    return 0;
}

/* Writes the owner's name as UTF-16 with its terminating null, as the registry holds it. */
int RegQueryValueExW(int key, const char *valueName, int reserved, int *type,
                     unsigned char *data, int *dataSize)
{
    const char *owner = getenv(OWNER_VARIABLE);
    char *in, *out;
    size_t inLeft, outLeft;
    iconv_t converter;
    size_t converted;

    if (key != OWNER_KEY || owner == NULL || strcasecmp(valueName, "Owner") != 0)
        return ERROR_FILE_NOT_FOUND;
    *type = REG_SZ;
    converter = iconv_open("UTF-16LE", "UTF-8");
    in = (char *)owner;
    inLeft = strlen(owner) + 1;
    out = (char *)data;
    outLeft = (size_t)*dataSize;
    converted = iconv(converter, &in, &inLeft, &out, &outLeft);
    iconv_close(converter);
    *dataSize = (int)(out - (char *)data);
    return converted == (size_t)-1 ? ERROR_MORE_DATA : 0;
}

int RegCloseKey(int key)
{
    return 0;
}

/* Starts the named program from the PATH, its command line passed as one argument with the
 * device's '\' separators mapped. Returns nonzero only when the program started. */
int CreateProcess(const char *imageName, const char *commandLine, void *processAttributes,
                  void *threadAttributes, int inheritHandles, int creationFlags,
                  void *environment, void *currentDirectory, unsigned char *startupInfo,
                  ProcessInfo *processInfo)
{
    char argument[4096];
    char *arguments[3];
    pid_t child;

    to_local_path(commandLine != NULL ? commandLine : "", argument, sizeof argument);
    arguments[0] = (char *)imageName;
    arguments[1] = argument;
    arguments[2] = NULL;
    if (posix_spawnp(&child, imageName, NULL, NULL, arguments, environ) != 0)
        return 0;
    if (processInfo != NULL) {
        processInfo->hProcess = child;
        processInfo->ProcessId = child;
    }
    return 1;
}
