/*
 * Stand-in for the token-info exports of the Windows-logon modules sGina.dll (XP GINA) and
 * BellenoCredentialProvider.dll (Vista credential provider), which cannot be had here. Built
 * twice, as libsGina.so and libBellenoCredentialProvider.so; Mono resolves the Declares of
 * BellenoUtility.WindowsLogin to them. Only the two exports the agent calls:
 *
 *   char *ReadTokenInfo(const char *pin, int *tokenInfoSize)
 *   int   WriteTokenInfo(const char *pin, const char *tokenInfo, int tokenInfoSize)
 *
 * The token keeps one record per PIN (the agent writes "user,password,DOMAIN"), one
 * "<pin>\t<record>" a line. With the token plugged (Office edition) the records sit in the file
 * "<BELLENO_EPASS_TOKEN>.tokeninfo", next to the token stand-in's state file
 * (stubs/EPassToken/SePassClass.vb). Without it (the variable unset or its file missing: the
 * Mobile edition, which keeps its data in the program's folder) they sit in "tokeninfo.dat" in the
 * folder of the running program, the one this library is loaded from beside Belleno.exe.
 *
 * Marshalling (Declare ... Lib "sGina.dll", ANSI): the PIN is a Char() without a terminating
 * NUL; Mono converts it to a NUL-terminated UTF-8 copy, which is what is read here (the .NET
 * marshaller gives no terminator). tokenInfo is a Char() of tokenInfoSize characters and is not
 * NUL-terminated either, so only tokenInfoSize bytes are read. A size of 0 removes the record.
 *
 * ReadTokenInfo: *tokenInfoSize is the caller's buffer size on entry (the agent passes 20000)
 * and the record's length on return. NULL when the PIN has no record. The returned pointer is a
 * buffer of this library, valid until the next call: the agent never frees it (it only copies
 * it with Marshal.PtrToStringAnsi).
 * WriteTokenInfo: 0 when stored, -1 when the file cannot be written.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <libgen.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define MAX_RECORD 20000
#define MAX_LINE (MAX_RECORD + 256)

static char g_record[MAX_RECORD + 1];

/* The records' file: beside the plugged token, else in the program's folder. */
static const char *state_file(void)
{
    static char path[4096];
    char lib[4096];
    Dl_info self;
    const char *token = getenv("BELLENO_EPASS_TOKEN");
    if (token != NULL && *token != '\0' && access(token, F_OK) == 0) {
        snprintf(path, sizeof(path), "%s.tokeninfo", token);
        return path;
    }
    if (dladdr((void *)state_file, &self) == 0 || self.dli_fname == NULL) return NULL;
    snprintf(lib, sizeof(lib), "%s", self.dli_fname);
    snprintf(path, sizeof(path), "%s/tokeninfo.dat", dirname(lib));
    return path;
}

/* The line's PIN matches: "<pin>\t". */
static int is_pin_line(const char *line, const char *pin)
{
    size_t n = strlen(pin);
    return strncmp(line, pin, n) == 0 && line[n] == '\t';
}

char *ReadTokenInfo(const char *pin, int *tokenInfoSize)
{
    static char line[MAX_LINE];
    const char *path = state_file();
    char *found = NULL;
    FILE *f;
    if (path == NULL || pin == NULL) return NULL;
    f = fopen(path, "r");
    if (f == NULL) return NULL;
    while (fgets(line, sizeof(line), f) != NULL) {
        if (is_pin_line(line, pin)) {
            char *rec = line + strlen(pin) + 1;
            size_t len = strcspn(rec, "\r\n");
            int max = (tokenInfoSize != NULL && *tokenInfoSize > 0 && *tokenInfoSize - 1 < MAX_RECORD) ? *tokenInfoSize - 1 : MAX_RECORD;
            if (len == 0) break;
            if ((int)len > max) len = (size_t)max;
            memcpy(g_record, rec, len);
            g_record[len] = '\0';
            if (tokenInfoSize != NULL) *tokenInfoSize = (int)len;
            found = g_record;
            break;
        }
    }
    fclose(f);
    return found;
}

int WriteTokenInfo(const char *pin, const char *tokenInfo, int tokenInfoSize)
{
    static char line[MAX_LINE];
    const char *path = state_file();
    char tmp[4200];
    FILE *in, *out;
    if (path == NULL || pin == NULL || tokenInfoSize < 0 || tokenInfoSize > MAX_RECORD) return -1;
    snprintf(tmp, sizeof(tmp), "%s.tmp", path);
    out = fopen(tmp, "w");
    if (out == NULL) return -1;
    /* Every other PIN's record is kept; this PIN's is replaced (or dropped for size 0). */
    in = fopen(path, "r");
    if (in != NULL) {
        while (fgets(line, sizeof(line), in) != NULL) {
            if (!is_pin_line(line, pin)) fputs(line, out);
        }
        fclose(in);
    }
    if (tokenInfoSize > 0) {
        fprintf(out, "%s\t", pin);
        fwrite(tokenInfo, 1, (size_t)tokenInfoSize, out);
        fputc('\n', out);
    }
    if (fclose(out) != 0 || rename(tmp, path) != 0) return -1;
    return 0;
}
