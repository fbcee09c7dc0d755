/*
 * Stand-in for the token edition's native ImportCertsDll.dll (declared in
 * src/BellenoUtility/BellenoUtilityWrapper.vb as ImportCertificate.ImportCertFromMemory, alias
 * ImportCertFromMem; used by Security.Certificates.ImportaCertificato and CAttivazione for the
 * OFFICE edition): ImportCertFromMem only.
 *
 * Build: gcc -shared -fPIC -O2 -o libImportCertsDll.so ImportCertsDll.c -lcrypto
 * Mono resolves DllImport "ImportCertsDll.dll" to libImportCertsDll.so next to the exe.
 *
 * The import itself is BellenoUtil.c's ImportPerCertBlob (that source is compiled in here, so
 * this library also carries its exports): the PKCS#12 is opened with the password and its
 * certificate lands in the current user's "My" store, where the certificates of the token
 * show up on Windows and where the program looks for them (Certificates.GetBellenoCertificates).
 * Nothing is written to the token stand-in (stubs/EPassToken), which keeps only the PIN; the
 * caller has checked the PIN on it just before, so UserPIN is not used.
 *
 * ImportCertFromMem(bytes, length, password, UserPIN): password and UserPIN are
 * NUL-terminated strings (the Declare passes Strings). Returns 0 imported, 32 wrong password,
 * -4 not a PKCS#12 or no certificate with its key in it, -6 the store cannot be written (the
 * callers show any code other than 0, 32 and 130 as "not loaded"). 130 (token full) is never
 * returned.
 */
#include "../BellenoUtil/BellenoUtil.c"

#define TOKEN_IMPORT_OK 0
#define TOKEN_IMPORT_WRONG_PASSWORD 32

int ImportCertFromMem(const unsigned char *certStream, int certLength, const char *password,
                      const char *UserPIN)
{
    int result = ImportPerCertBlob(certStream, certLength, password);

    (void)UserPIN;
    switch (result) {
    case IMPORT_OK:
        return TOKEN_IMPORT_OK;
    case IMPORT_WRONG_PASSWORD:
        return TOKEN_IMPORT_WRONG_PASSWORD;
    default:
        return result;
    }
}
