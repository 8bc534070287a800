/* Stand-in for Windows CE's coredll.dll: the CryptoAPI calls of the "Microsoft Base Cryptographic
 * Provider v1.0" that ZalteVoLIB makes (MD5 hash, 40-bit RC2 key in CBC mode with PKCS#5 padding),
 * plus GetLastError and FormatMessage. The work is handed on to libcrypto. Mono loads it as
 * libcoredll.so for DllImport "coredll.dll". */
#define OPENSSL_SUPPRESS_DEPRECATED
#include <stdlib.h>
#include <string.h>
#include <stdio.h>
#include <openssl/md5.h>
#include <openssl/rc2.h>

#define CALG_MD5 0x8003
#define CALG_RC2 0x6602
#define ERROR_MORE_DATA 234
#define NTE_BAD_DATA 0x80090005u
#define NTE_BAD_ALGID 0x80090008u

typedef struct { RC2_KEY key; unsigned char iv[8]; } Key;

static __thread unsigned int last_error;

static int fail(unsigned int code) { last_error = code; return 0; }

int CryptAcquireContext(void **phProv, const char *container, const char *provider, int type, int flags)
{
    *phProv = malloc(1);
    return 1;
}

int CryptReleaseContext(void *hProv, int flags) { free(hProv); return 1; }

int CryptCreateHash(void *hProv, int algid, void *hKey, int flags, MD5_CTX **phHash)
{
    if (algid != CALG_MD5) return fail(NTE_BAD_ALGID);
    *phHash = malloc(sizeof(MD5_CTX));
    MD5_Init(*phHash);
    return 1;
}

int CryptHashData(MD5_CTX *hHash, const unsigned char *data, int len, int flags)
{
    MD5_Update(hHash, data, len);
    return 1;
}

int CryptDestroyHash(MD5_CTX *hHash) { free(hHash); return 1; }

/* The Base provider's default RC2 key: 40 bits of the hash value and eleven bytes of zero salt. */
int CryptDeriveKey(void *hProv, int algid, MD5_CTX *hBaseData, int flags, Key **phKey)
{
    unsigned char digest[MD5_DIGEST_LENGTH], material[16] = {0};
    MD5_CTX copy = *hBaseData;
    if (algid != CALG_RC2) return fail(NTE_BAD_ALGID);
    MD5_Final(digest, &copy);
    memcpy(material, digest, 5);
    *phKey = calloc(1, sizeof(Key));
    RC2_set_key(&(*phKey)->key, sizeof material, material, 40);
    return 1;
}

int CryptDestroyKey(Key *hKey) { free(hKey); return 1; }

int CryptEncrypt(Key *hKey, void *hHash, int final, int flags, unsigned char *data, int *len, int bufLen)
{
    int padded = final ? (*len / 8 + 1) * 8 : *len;
    if (data == NULL) { *len = padded; return 1; }
    if (bufLen < padded) { *len = padded; return fail(ERROR_MORE_DATA); }
    memset(data + *len, padded - *len, padded - *len);
    RC2_cbc_encrypt(data, data, padded, &hKey->key, hKey->iv, RC2_ENCRYPT);
    if (final) memset(hKey->iv, 0, 8);
    *len = padded;
    return 1;
}

int CryptDecrypt(Key *hKey, void *hHash, int final, int flags, unsigned char *data, int *len)
{
    int pad, i;
    if (*len % 8 != 0) return fail(NTE_BAD_DATA);
    RC2_cbc_encrypt(data, data, *len, &hKey->key, hKey->iv, RC2_DECRYPT);
    if (!final) return 1;
    memset(hKey->iv, 0, 8);
    pad = *len ? data[*len - 1] : 0;
    if (pad < 1 || pad > 8) return fail(NTE_BAD_DATA);
    for (i = *len - pad; i < *len; i++)
        if (data[i] != pad) return fail(NTE_BAD_DATA);
    *len -= pad;
    return 1;
}

unsigned int GetLastError(void) { return last_error; }

int FormatMessage(int flags, const char *source, unsigned int id, int lang, char *buffer, int size, char **args)
{
    const char *text = id == NTE_BAD_DATA ? "Bad Data." : id == NTE_BAD_ALGID ? "Invalid algorithm specified."
                     : id == ERROR_MORE_DATA ? "More data is available." : NULL;
    if (text == NULL) return 0;
    return snprintf(buffer, size, "%s", text);
}
