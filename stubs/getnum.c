/* Stand-in for GETNUM.DLL, the maker's release-code generator, which cannot be had here. It
 * computes no key: every call fails and leaves KeyCode as it was. */
#include <stdint.h>

int16_t GetKey(const int32_t *serial, int32_t *key_code)
{
    (void)serial;
    (void)key_code;
    return 1;
}
