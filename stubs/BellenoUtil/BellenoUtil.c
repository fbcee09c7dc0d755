/*
 * Stand-in for the native BellenoUtil.dll (as declared in
 * src/BellenoUtility/BellenoUtilityWrapper.vb): the AES of class Crypto (used by
 * src/Cryptography/Aes.vb) and ImportPerCertBlob of class ImportCertificate (used by
 * Security.Certificates.InvioCertificatoDLL), through OpenSSL. Nothing else of the DLL is
 * provided.
 *
 * Build: gcc -shared -fPIC -O2 -o libBellenoUtil.so BellenoUtil.c -lcrypto
 * Mono resolves DllImport "BellenoUtil.dll" to libBellenoUtil.so next to the exe.
 *
 * AES semantics:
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
 *
 * ImportPerCertBlob(bytes, length, password) semantics:
 *  - Opens the PKCS#12 (.pfx/.p12) with the password (a NUL-terminated char string: the
 *    Declare passes a Char() as one byte a character, and the caller ends it with a NUL, as
 *    the function has no length for it; "" also tries the absent password, as Windows does)
 *    and puts its certificate, the one that goes with its private key, into the current
 *    user's "My" store as Mono's X509Store keeps it (see below). The private key and any
 *    other (CA) certificates are not stored. OpenSSL's legacy provider is loaded when present,
 *    so that files made with the old algorithms (RC2-40, 3DES: Windows' export) open too.
 *  - Returns the codes the callers decode: 1 imported (also when the store already had it),
 *    -4 not a PKCS#12 or no certificate with its key in it, -5 wrong password (the MAC does
 *    not verify, or the contents do not decrypt when there is no MAC), -6 the store cannot be
 *    written. Nothing is written unless 1 is returned.
 *  - The store: $XDG_CONFIG_HOME (else $HOME/.config)/.mono/certs/My, created when missing,
 *    one DER file a certificate, named as Mono's Mono.Security X509Store.Import names it so
 *    that X509Store reads it back and removes it: "ski-" + the Subject Key Identifier + the
 *    serial number's bytes reversed, in upper-case hex, + ".cer"; with no Subject Key
 *    Identifier "tbp-" + the hash of the to-be-signed part (with the signature's digest) +
 *    ".cer". A file already there under its name (for "ski-", with or without the serial, as
 *    Mono looks) counts as imported.
 */
#include <errno.h>
#include <limits.h>
#include <pwd.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>
#include <openssl/crypto.h>
#include <openssl/evp.h>
#include <openssl/objects.h>
#include <openssl/pkcs12.h>
#include <openssl/provider.h>
#include <openssl/x509.h>
#include <openssl/x509v3.h>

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

/* ---- ImportPerCertBlob ---- */

#define IMPORT_OK 1
#define IMPORT_INVALID_CERT (-4)
#define IMPORT_WRONG_PASSWORD (-5)
#define IMPORT_STORE_ERROR (-6)

/* Loading a provider by name turns off the implicit default one, so both are loaded. */
static void load_providers(void)
{
    static int loaded = 0;

    if (!loaded) {
        OSSL_PROVIDER_load(NULL, "default");
        OSSL_PROVIDER_load(NULL, "legacy");
        loaded = 1;
    }
}

/* The folder of the current user's My store, as Mono's X509Store finds it. */
static int my_store_dir(char *buf, size_t size)
{
    const char *config = getenv("XDG_CONFIG_HOME");
    const char *home;
    int n;

    if (config != NULL && config[0] != '\0') {
        n = snprintf(buf, size, "%s/.mono/certs/My", config);
    } else {
        home = getenv("HOME");
        if (home == NULL || home[0] == '\0') {
            struct passwd *pw = getpwuid(getuid());
            home = pw != NULL ? pw->pw_dir : NULL;
        }
        if (home == NULL)
            return 0;
        n = snprintf(buf, size, "%s/.config/.mono/certs/My", home);
    }
    return n > 0 && (size_t)n < size;
}

/* mkdir -p */
static int make_dirs(char *path)
{
    char *p;

    for (p = path + 1; *p != '\0'; p++) {
        if (*p == '/') {
            *p = '\0';
            if (mkdir(path, 0755) != 0 && errno != EEXIST) {
                *p = '/';
                return 0;
            }
            *p = '/';
        }
    }
    return mkdir(path, 0755) == 0 || errno == EEXIST;
}

static void append_hex(char *dst, const unsigned char *bytes, size_t n, int reversed)
{
    static const char digits[] = "0123456789ABCDEF";
    size_t i, len = strlen(dst);

    for (i = 0; i < n; i++) {
        unsigned char b = bytes[reversed ? n - 1 - i : i];
        dst[len++] = digits[b >> 4];
        dst[len++] = digits[b & 0x0F];
    }
    dst[len] = '\0';
}

/* Header of the DER element at der: sets the header and contents lengths. */
static int der_header(const unsigned char *der, long avail, long *hdr, long *len)
{
    long i, n;

    if (avail < 2)
        return 0;
    if (der[1] < 0x80) {
        *hdr = 2;
        *len = der[1];
    } else {
        n = der[1] & 0x7F;
        if (n == 0 || n > 4 || avail < 2 + n)
            return 0;
        *len = 0;
        for (i = 0; i < n; i++)
            *len = (*len << 8) | der[2 + i];
        *hdr = 2 + n;
    }
    return *len <= avail - *hdr;
}

/*
 * The store file names of the certificate (DER der): with_serial 0 gives the "ski-" name
 * without the serial (or the "tbp-" name), 1 the name Mono writes. 0 when it cannot be made.
 */
static int store_name(X509 *cert, const unsigned char *der, long der_len, int with_serial,
                      char *name, size_t size)
{
    ASN1_OCTET_STRING *ski = X509_get_ext_d2i(cert, NID_subject_key_identifier, NULL, NULL);
    int ok = 0;

    name[0] = '\0';
    if (ski != NULL) {
        unsigned char *serial = NULL;
        int serial_len = i2d_ASN1_INTEGER(X509_get0_serialNumber(cert), &serial);
        long hdr, len;

        if (serial_len > 0 && der_header(serial, serial_len, &hdr, &len)
            && (size_t)(4 + 2 * (ski->length + len) + 5) <= size) {
            strcpy(name, "ski-");
            append_hex(name, ski->data, (size_t)ski->length, 0);
            if (with_serial)
                append_hex(name, serial + hdr, (size_t)len, 1);
            strcat(name, ".cer");
            ok = 1;
        }
        OPENSSL_free(serial);
        ASN1_OCTET_STRING_free(ski);
    } else {
        /* Certificate ::= SEQUENCE { tbsCertificate, ... }: hash the tbsCertificate element. */
        long hdr, len, tbs_hdr, tbs_len;
        int md_nid;
        const EVP_MD *md;
        unsigned char hash[EVP_MAX_MD_SIZE];
        unsigned int hash_len;

        if (der_header(der, der_len, &hdr, &len)
            && der_header(der + hdr, len, &tbs_hdr, &tbs_len)
            && OBJ_find_sigid_algs(X509_get_signature_nid(cert), &md_nid, NULL)
            && (md = EVP_get_digestbynid(md_nid)) != NULL
            && EVP_Digest(der + hdr, (size_t)(tbs_hdr + tbs_len), hash, &hash_len, md, NULL)
            && (size_t)(4 + 2 * hash_len + 5) <= size) {
            strcpy(name, "tbp-");
            append_hex(name, hash, hash_len, 0);
            strcat(name, ".cer");
            ok = 1;
        }
    }
    return ok;
}

/* Writes the certificate into the My store; IMPORT_OK or IMPORT_STORE_ERROR. */
static int add_to_my_store(X509 *cert)
{
    char dir[PATH_MAX], name[512], path[PATH_MAX + 512];
    unsigned char *der = NULL;
    int der_len, result = IMPORT_STORE_ERROR;
    FILE *f;

    der_len = i2d_X509(cert, &der);
    if (der_len <= 0)
        return IMPORT_STORE_ERROR;
    if (my_store_dir(dir, sizeof(dir)) && make_dirs(dir)
        && store_name(cert, der, der_len, 0, name, sizeof(name))) {
        snprintf(path, sizeof(path), "%s/%s", dir, name);
        if (access(path, F_OK) == 0) {
            result = IMPORT_OK;
        } else if (store_name(cert, der, der_len, 1, name, sizeof(name))) {
            snprintf(path, sizeof(path), "%s/%s", dir, name);
            if (access(path, F_OK) == 0) {
                result = IMPORT_OK;
            } else if ((f = fopen(path, "wb")) != NULL) {
                if (fwrite(der, 1, (size_t)der_len, f) == (size_t)der_len)
                    result = IMPORT_OK;
                if (fclose(f) != 0)
                    result = IMPORT_STORE_ERROR;
                if (result != IMPORT_OK)
                    unlink(path);
            }
        }
    }
    OPENSSL_free(der);
    return result;
}

int ImportPerCertBlob(const unsigned char *arrByte, int lung, const char *password)
{
    const unsigned char *p = arrByte;
    PKCS12 *p12;
    EVP_PKEY *key = NULL;
    X509 *cert = NULL;
    STACK_OF(X509) *ca = NULL;
    int result;

    if (arrByte == NULL || lung <= 0)
        return IMPORT_INVALID_CERT;
    if (password == NULL)
        password = "";
    load_providers();

    p12 = d2i_PKCS12(NULL, &p, lung);
    if (p12 == NULL)
        return IMPORT_INVALID_CERT;

    if (PKCS12_mac_present(p12)) {
        if (PKCS12_verify_mac(p12, password, -1)) {
            /* the password as given */
        } else if (password[0] == '\0' && PKCS12_verify_mac(p12, NULL, 0)) {
            password = NULL;
        } else {
            PKCS12_free(p12);
            return IMPORT_WRONG_PASSWORD;
        }
        result = PKCS12_parse(p12, password, &key, &cert, &ca) ? IMPORT_OK : IMPORT_INVALID_CERT;
    } else {
        result = PKCS12_parse(p12, password, &key, &cert, &ca) ? IMPORT_OK : IMPORT_WRONG_PASSWORD;
    }

    if (result == IMPORT_OK)
        result = cert != NULL ? add_to_my_store(cert) : IMPORT_INVALID_CERT;

    EVP_PKEY_free(key);
    X509_free(cert);
    sk_X509_pop_free(ca, X509_free);
    PKCS12_free(p12);
    return result;
}
