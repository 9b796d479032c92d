/* Stand-in for KERNEL32.DLL, the Windows system library, under Mono. It is not that library: it
 * holds only the one function B1.Forms calls (Helpers.GCHelper.FlushMemory) and maps it onto the
 * C library. B1.Forms.dll.config points Mono at it; it is built with gcc during the build. */
#include <malloc.h>
#include <stddef.h>

/* Windows trims the process's working set when both sizes are (SIZE_T)-1, the only values the
 * library passes; here the C library hands its free heap memory back to the system. Both the
 * 32-bit and the 64-bit declaration of the library land here: SIZE_T is size_t, BOOL an int. */
int SetProcessWorkingSetSize(void *hProcess, size_t dwMinimumWorkingSetSize, size_t dwMaximumWorkingSetSize)
{
    (void)hProcess;
    (void)dwMinimumWorkingSetSize;
    (void)dwMaximumWorkingSetSize;
    malloc_trim(0);
    return 1;
}
