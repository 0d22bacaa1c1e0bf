/* Stand-in for Windows' wintrust.dll: WinVerifyTrust hands the check on to osslsigncode verify. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

typedef struct
{
    uint32_t cbStruct;
    const uint16_t *pcwszFilePath;
    void *hFile;
    void *pgKnownSubject;
} WINTRUST_FILE_INFO;

typedef struct
{
    uint32_t cbStruct;
    void *pPolicyCallbackData;
    void *pSIPClientData;
    uint32_t dwUIChoice;
    uint32_t fdwRevocationChecks;
    uint32_t dwUnionChoice;
    WINTRUST_FILE_INFO *pFile;
    uint32_t dwStateAction;
    void *hWVTStateData;
    void *pwszURLReference;
    uint32_t dwProvFlags;
    uint32_t dwUIContext;
    void *pSignatureSettings;
} WINTRUST_DATA;

/* UTF-16 to UTF-8; returns 0 when the path does not fit. */
static int to_utf8(const uint16_t *s, char *o, size_t n)
{
    size_t k = 0;
    for (; *s; s++)
    {
        uint32_t c = *s;
        if (c >= 0xD800 && c < 0xDC00 && s[1] >= 0xDC00 && s[1] < 0xE000)
            c = 0x10000 + ((c - 0xD800) << 10) + (*++s - 0xDC00);
        if (k + 5 > n)
            return 0;
        if (c < 0x80)
            o[k++] = (char)c;
        else if (c < 0x800)
            o[k++] = (char)(0xC0 | c >> 6), o[k++] = (char)(0x80 | (c & 0x3F));
        else if (c < 0x10000)
            o[k++] = (char)(0xE0 | c >> 12), o[k++] = (char)(0x80 | (c >> 6 & 0x3F)), o[k++] = (char)(0x80 | (c & 0x3F));
        else
            o[k++] = (char)(0xF0 | c >> 18), o[k++] = (char)(0x80 | (c >> 12 & 0x3F)),
            o[k++] = (char)(0x80 | (c >> 6 & 0x3F)), o[k++] = (char)(0x80 | (c & 0x3F));
    }
    o[k] = 0;
    return 1;
}

int32_t WinVerifyTrust(void *hwnd, void *actionId, WINTRUST_DATA *data)
{
    static char out[65536];
    char path[4096], buf[4096];
    const char *ca = getenv("WINTRUST_CAFILE");
    size_t len = 0;
    ssize_t r;
    int fd[2], status, ok;
    pid_t pid;

    if (data->dwStateAction == 2)
        return 0;
    if (data->dwUnionChoice != 1 || !data->pFile || !data->pFile->pcwszFilePath
        || !to_utf8(data->pFile->pcwszFilePath, path, sizeof path))
        return (int32_t)0x80070057; /* E_INVALIDARG */
    if (!ca || !*ca)
        ca = "/etc/ssl/certs/ca-certificates.crt";
    if (pipe(fd))
        return (int32_t)0x800B010B; /* TRUST_E_FAIL */
    pid = fork();
    if (pid == 0)
    {
        dup2(fd[1], 1);
        dup2(fd[1], 2);
        close(fd[0]);
        close(fd[1]);
        execlp("osslsigncode", "osslsigncode", "verify", "-in", path, "-CAfile", ca, (char *)0);
        _exit(127);
    }
    close(fd[1]);
    while ((r = read(fd[0], buf, sizeof buf)) > 0)
        if (len + r < sizeof out)
            memcpy(out + len, buf, r), len += r;
    close(fd[0]);
    out[len] = 0;
    if (pid < 0)
        return (int32_t)0x800B010B;
    /* The host runtime may reap the child first; then the tool's last line tells the outcome. */
    ok = waitpid(pid, &status, 0) == pid ? WIFEXITED(status) && WEXITSTATUS(status) == 0
                                         : strstr(out, "\nSucceeded") != NULL;
    if (ok)
        return 0;
    if (strstr(out, "No signature found"))
        return (int32_t)0x800B0100; /* TRUST_E_NOSIGNATURE */
    if (strstr(out, "MISMATCH"))
        return (int32_t)0x80096010; /* TRUST_E_BAD_DIGEST */
    if (strstr(out, "certificate has expired"))
        return (int32_t)0x800B0101; /* CERT_E_EXPIRED */
    if (strstr(out, "certificate revoked"))
        return (int32_t)0x800B010C; /* CERT_E_REVOKED */
    if (strstr(out, "self-signed certificate") || strstr(out, "unable to get local issuer")
        || strstr(out, "unable to get issuer"))
        return (int32_t)0x800B0109; /* CERT_E_UNTRUSTEDROOT */
    return (int32_t)0x800B010B;
}
