/*
 * Stand-in for urlmon.dll's URLDownloadToFileA, for Mono (built as liburlmon.so beside the exe):
 * hands the download to libcurl. Backslashes in the file name are folder separators, as on
 * Windows. Returns 0 when the file was written, non-zero on any failure (no answer, an HTTP
 * error).
 */
#include <curl/curl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define E_FAIL ((int)0x80004005)

int URLDownloadToFileA(int pCaller, const char *szURL, const char *szFileName, int dwReserved,
                       int lpfnCB)
{
    char *path = strdup(szFileName);
    CURLcode rc = CURLE_FAILED_INIT;
    CURL *curl = curl_easy_init();
    FILE *f;

    for (char *p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    f = fopen(path, "wb");
    if (f && curl) {
        curl_easy_setopt(curl, CURLOPT_URL, szURL);
        curl_easy_setopt(curl, CURLOPT_WRITEDATA, f);
        curl_easy_setopt(curl, CURLOPT_FAILONERROR, 1L);
        curl_easy_setopt(curl, CURLOPT_FOLLOWLOCATION, 1L);
        rc = curl_easy_perform(curl);
    }
    if (f)
        fclose(f);
    if (rc != CURLE_OK)
        remove(path);
    if (curl)
        curl_easy_cleanup(curl);
    free(path);
    return rc == CURLE_OK ? 0 : E_FAIL;
}
