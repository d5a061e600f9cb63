/* Stand-in for the dongle drivers dpwin32_A01.dll, dpwin64_A01.dll, dpwin32_A04.dll and
 * dpwin64_A04.dll (DDProtCheck, declared in 002_Server/src/dris_code.vb), for a dongle that
 * cannot be had here. It is a licence check: it answers 401, no dongle, to every call and
 * never reads its arguments. The Makefile builds one library of each name from this file. */

#define NO_DONGLE 401

int DDProtCheck(void *dris, unsigned char *data)
{
    (void)dris;
    (void)data;
    return NO_DONGLE;
}
