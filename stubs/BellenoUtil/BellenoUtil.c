/*
 * Stand-in for the AES part of the native BellenoUtil.dll (as declared in
 * src/BellenoUtility/BellenoUtilityWrapper.vb, class Crypto, and used by
 * src/Cryptography/Aes.vb): AES in CBC mode with PKCS#7 padding through OpenSSL's EVP API.
 * Nothing else of the DLL is provided.
 *
 * Build: gcc -shared -fPIC -O2 -o libBellenoUtil.so BellenoUtil.c -lcrypto
 * Mono resolves DllImport "BellenoUtil.dll" to libBellenoUtil.so next to the exe.
 *
 * Semantics:
 *  - Key: aes_set_key copies the first nBits/8 bytes of key (nBits 128, 192 or 256; the
 *    program always passes 256 with a 33-byte buffer holding the key's characters,
 *    zero-padded, so the key used is those 32 bytes).
 *  - IV: 16 zero bytes (there is no IV parameter, and the caller's output buffer has no room
 *    to carry one), so equal plaintexts under equal keys give equal ciphertexts.
 *  - aes_encrypt writes (size / 16 + 1) * 16 bytes to output and returns that count.
 *  - aes_decrypt writes the plaintext (at most size - 1 bytes) to output and returns its
 *    length; nothing is written when it fails.
 *  - Failure returns -1: no context or key, bad arguments, ciphertext length not a positive
 *    multiple of 16, or bad padding (what a wrong key almost always gives).
 *  The caller allocates output: (size \ 15 + 1) * 16 + 1 bytes, enough for both.
 */
#include <limits.h>
#include <stdlib.h>
#include <string.h>
#include <openssl/crypto.h>
#include <openssl/evp.h>

#define AES_BLOCK 16
#define AES_MAX_KEY 32

typedef struct {
    unsigned char key[AES_MAX_KEY];
    int key_bits; /* 0 until aes_set_key succeeds */
} aes_context;

static const EVP_CIPHER *cipher_for(int key_bits)
{
    switch (key_bits) {
    case 128: return EVP_aes_128_cbc();
    case 192: return EVP_aes_192_cbc();
    case 256: return EVP_aes_256_cbc();
    default:  return NULL;
    }
}

/* Runs one whole CBC/PKCS#7 operation; returns the output length or -1. */
static int aes_run(aes_context *ctx, const unsigned char *input, unsigned char *output,
                   int size, int encrypt)
{
    static const unsigned char zero_iv[AES_BLOCK] = {0};
    const EVP_CIPHER *cipher;
    EVP_CIPHER_CTX *evp;
    int len1 = 0, len2 = 0, ok;

    if (ctx == NULL || output == NULL || size < 0 || (size > 0 && input == NULL))
        return -1;
    cipher = cipher_for(ctx->key_bits);
    if (cipher == NULL)
        return -1;
    if (size > INT_MAX - 2 * AES_BLOCK)
        return -1;

    evp = EVP_CIPHER_CTX_new();
    if (evp == NULL)
        return -1;
    ok = EVP_CipherInit_ex(evp, cipher, NULL, ctx->key, zero_iv, encrypt) == 1
         && EVP_CIPHER_CTX_set_padding(evp, 1) == 1
         && EVP_CipherUpdate(evp, output, &len1, input, size) == 1
         && EVP_CipherFinal_ex(evp, output + len1, &len2) == 1;
    EVP_CIPHER_CTX_free(evp);
    return ok ? len1 + len2 : -1;
}

void *alloc_aes_context(void)
{
    return calloc(1, sizeof(aes_context));
}

/* Returns context, or NULL (key left unset) when nBits is not 128/192/256. */
void *aes_set_key(void *context, const unsigned char *key, int nBits)
{
    aes_context *ctx = (aes_context *)context;

    if (ctx == NULL)
        return NULL;
    OPENSSL_cleanse(ctx, sizeof(*ctx));
    if (key == NULL || cipher_for(nBits) == NULL)
        return NULL;
    memcpy(ctx->key, key, (size_t)(nBits / 8));
    ctx->key_bits = nBits;
    return ctx;
}

int aes_encrypt(void *context, const unsigned char *input, unsigned char *output, int size)
{
    return aes_run((aes_context *)context, input, output, size, 1);
}

int aes_decrypt(void *context, const unsigned char *input, unsigned char *output, int size)
{
    unsigned char *plain;
    int n;

    if (context == NULL || input == NULL || output == NULL || size <= 0
        || size % AES_BLOCK != 0)
        return -1;
    /* Decrypt into scratch space (EVP may need size + block bytes) so that only a
     * correctly padded plaintext ever reaches the caller's buffer. */
    plain = (unsigned char *)malloc((size_t)size + AES_BLOCK);
    if (plain == NULL)
        return -1;
    n = aes_run((aes_context *)context, input, plain, size, 0);
    if (n >= 0)
        memcpy(output, plain, (size_t)n);
    OPENSSL_cleanse(plain, (size_t)size + AES_BLOCK);
    free(plain);
    return n;
}

/* Wipes and frees the context; always returns NULL. */
void *free_aes_context(void *context)
{
    if (context != NULL) {
        OPENSSL_cleanse(context, sizeof(aes_context));
        free(context);
    }
    return NULL;
}
