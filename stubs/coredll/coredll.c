/*
 * Stand-in for coredll.dll, the power library of the pocket device that WisEx was written for.
 * PowerState.vb calls these two functions through P/Invoke; built as libcoredll.so beside
 * WisEx.exe, this reports each call and its arguments on standard error and returns success.
 * Nothing is powered on or reset.
 */
#include <stdio.h>

/* BOOL PowerPolicyNotify(DWORD dwMessage, DWORD dwData) */
int PowerPolicyNotify(int message, int data)
{
    fprintf(stderr, "coredll: PowerPolicyNotify(%d, %d)\n", message, data);
    return 1;
}

/* DWORD SetSystemPowerState(LPCWSTR pwsSystemState, DWORD StateFlags, DWORD Options) */
int SetSystemPowerState(const char *state, int flags, int options)
{
    fprintf(stderr, "coredll: SetSystemPowerState(%s, 0x%X, 0x%X)\n", state ? state : "NULL", flags, options);
    return 0;
}
