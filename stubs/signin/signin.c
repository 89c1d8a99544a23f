/* Stand-in for the Windows sign-in calls of AdminTool's Impersonation.vb (advapi32 LogonUserA and
   DuplicateToken, kernel32 CloseHandle), loaded through the dllmap in AdminTool.exe.config. Under
   Mono on Linux a token is a user id that WindowsIdentity.Impersonate switches to, so the sign-in
   gives the account running the program. The one non-VB file: VB cannot export native entry points. */
#include <stdint.h>
#include <unistd.h>

int LogonUserA(const char *user, const char *domain, const char *password, int type, int provider, intptr_t *token)
{
    *token = (intptr_t) geteuid();
    return 1;
}

int DuplicateToken(intptr_t existing, int level, intptr_t *duplicate)
{
    *duplicate = existing;
    return 1;
}

long CloseHandle(intptr_t handle)
{
    return 1;
}
