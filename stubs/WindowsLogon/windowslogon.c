/* Stand-in for the Windows sign-in service: LogonUser (advapi32.dll) and CloseHandle (kernel32.dll),
 * as WindowsTokenProvider calls them. A user signs in when the users file named by the environment
 * variable WINDOWS_USERS_FILE holds a line "domain\user:password" (or "user:password" for an empty
 * or "." domain) matching the user name, domain (both in any case) and password. */
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define ERROR_LOGON_FAILURE 1326

typedef struct { char user[256]; } token_t;

static int matches(char *line, const char *user, const char *domain, const char *password)
{
    char *colon = strchr(line, ':');
    char *name, *slash, *line_domain = "";
    if (colon == NULL) return 0;
    *colon = '\0';
    name = line;
    slash = strchr(line, '\\');
    if (slash != NULL) { *slash = '\0'; line_domain = line; name = slash + 1; }
    if (domain == NULL || strcmp(domain, ".") == 0) domain = "";
    return strcasecmp(name, user) == 0 && strcasecmp(line_domain, domain) == 0 && strcmp(colon + 1, password) == 0;
}

int LogonUser(const char *user, const char *domain, const char *password, int logonType, int logonProvider, void **token)
{
    const char *path = getenv("WINDOWS_USERS_FILE");
    char line[1024];
    int found = 0;
    FILE *file;
    *token = NULL;
    if (user == NULL || *user == '\0' || path == NULL || (file = fopen(path, "r")) == NULL) {
        errno = ERROR_LOGON_FAILURE;
        return 0;
    }
    while (!found && fgets(line, sizeof line, file) != NULL) {
        line[strcspn(line, "\r\n")] = '\0';
        found = matches(line, user, domain, password == NULL ? "" : password);
    }
    fclose(file);
    if (!found) {
        errno = ERROR_LOGON_FAILURE;
        return 0;
    }
    *token = calloc(1, sizeof(token_t));
    snprintf(((token_t *)*token)->user, sizeof(((token_t *)*token)->user), "%s", user);
    return 1;
}

int CloseHandle(void *handle)
{
    if (handle == NULL) return 0;
    free(handle);
    return 1;
}
