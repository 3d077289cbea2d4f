/* Stand-in for shell32's SHGetDiskFreeSpaceA, a Windows DLL that can't be had here: it reads the
   volume's real figures with statvfs. A bare drive such as "c:" stands for the root "/"; any other
   volume is a path of this machine. Returns nonzero on success, 0 when the volume can't be read. */
#include <stdint.h>
#include <string.h>
#include <sys/statvfs.h>

int SHGetDiskFreeSpaceA(const char *volume, int64_t *free_caller, int64_t *total, int64_t *free_bytes)
{
    struct statvfs st;
    if (strlen(volume) == 2 && volume[1] == ':')
        volume = "/";
    if (statvfs(volume, &st) != 0)
        return 0;
    *free_caller = (int64_t)st.f_bavail * st.f_frsize;
    *total = (int64_t)st.f_blocks * st.f_frsize;
    *free_bytes = (int64_t)st.f_bfree * st.f_frsize;
    return 1;
}
