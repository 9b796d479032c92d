/* Stand-in for the client's AddOnInstallAPI.dll, the library through which an add-on installer
 * tells the running client how the install or uninstall went. It is not the client: each call
 * writes one line to standard output saying what the client was told. Built with gcc into
 * libAddOnInstallAPI.so next to the installer, where Mono's DllImport finds it. */
#include <stdio.h>

static int told(const char *line, const char *detail)
{
    printf("[AddOnInstallAPI] %s%s\n", line, detail);
    fflush(stdout);
    return 0;
}

/* The folder comes as a writable string (VBByRefStr); the client leaves it as given. */
int SetAddOnFolder(char *path)
{
    return told("add-on folder: ", path);
}

int EndInstallEx(char *errInfo, int success)
{
    return told("install ended, success: ", success ? "yes" : "no");
}

int EndUninstall(char *errInfo, int success)
{
    return told("uninstall ended, success: ", success ? "yes" : "no");
}

int RestartNeeded(void)
{
    return told("the client must restart", "");
}

int B1Info(char **buffer, int length)
{
    return told("asked for the client's information", "");
}
