/*
 * Stand-in for filechck.dll, the vendor's native activation library, which cannot be had here.
 * It exports the functions that both clsProductActivation wrappers declare. It only ever holds a
 * trial: no key, code, setting or date makes it report an activated licence, and the activation
 * server it stands for always refuses.
 *
 * The trial's state is a small text table: the file named by FILECHCK_TABLE, else filechck.tbl in
 * the current folder, made on first use as
 *     start YYYYMMDD  expiry YYYYMMDD  uses N  removed 0|1
 * Build: gcc -shared -fPIC -o filechck.dll filechck.c
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

typedef struct { int start, expiry, uses, removed; } table;

static char proxy_username[100], proxy_password[100];

/* A day as the number YYYYMMDD, today moved by the given number of days. */
static int day_number(int days_from_today)
{
    time_t now = time(NULL);
    struct tm t = *localtime(&now);
    t.tm_mday += days_from_today;
    mktime(&t);
    return (t.tm_year + 1900) * 10000 + (t.tm_mon + 1) * 100 + t.tm_mday;
}

static const char *table_path(void)
{
    const char *path = getenv("FILECHCK_TABLE");
    return path && *path ? path : "filechck.tbl";
}

static int save_table(const table *t)
{
    FILE *f = fopen(table_path(), "w");
    if (!f) return -81;
    fprintf(f, "start %d\nexpiry %d\nuses %d\nremoved %d\n", t->start, t->expiry, t->uses, t->removed);
    fclose(f);
    return 0;
}

/* 0, or -80 when the table can't be read. A missing table starts a new trial. */
static int load_table(table *t)
{
    FILE *f = fopen(table_path(), "r");
    if (!f) {
        t->start = day_number(0);
        t->expiry = day_number(30);
        t->uses = 10;
        t->removed = 0;
        return save_table(t) ? -80 : 0;
    }
    int n = fscanf(f, " start %d expiry %d uses %d removed %d", &t->start, &t->expiry, &t->uses, &t->removed);
    fclose(f);
    return n == 4 ? 0 : -80;
}

/* 0 while the trial runs, else -4 with its status; -99 when the clock is set back. */
static int trial_state(const table *t, int *status)
{
    int today = day_number(0);
    if (today < t->start) return -99;
    if (t->removed) { *status = 20; return -4; }
    if (t->uses <= 0) { *status = 10; return -4; }
    if (today > t->expiry) { *status = 9; return -4; }
    *status = 7;
    return 0;
}

/* FNV-1a, to derive IDs and codes from text. */
static unsigned long long hash(const char *text)
{
    unsigned long long h = 14695981039346656037ULL;
    for (; *text; text++) h = (h ^ (unsigned char)*text) * 1099511628211ULL;
    return h;
}

static void computer_id(char *id, size_t size)
{
    char source[256] = "";
    FILE *f = fopen("/etc/machine-id", "r");
    if (!f || !fgets(source, sizeof source, f) || !*source) gethostname(source, sizeof source - 1);
    if (f) fclose(f);
    unsigned long long h = hash(source);
    snprintf(id, size, "%04X-%04X-%04X-%04X", (unsigned)(h >> 48), (unsigned)(h >> 32) & 0xFFFF,
             (unsigned)(h >> 16) & 0xFFFF, (unsigned)h & 0xFFFF);
}

/* A number derived from this computer's ID and the given number. */
static unsigned long long derive(int number)
{
    char source[64];
    computer_id(source, 40);
    snprintf(source + strlen(source), 24, "/%d", number);
    return hash(source);
}

int ReturnVersion(void)
{
    const char *version = getenv("FILECHCK_VERSION");
    return version && *version ? atoi(version) : 593;
}

int AuditLicense(int *status)
{
    table t;
    int rc = load_table(&t);
    return rc ? rc : trial_state(&t, status);
}

int ViewExpirationDate(int *month, int *day, int *year)
{
    table t;
    int rc = load_table(&t);
    if (rc) return rc;
    *year = t.expiry / 10000;
    *month = t.expiry / 100 % 100;
    *day = t.expiry % 100;
    return 0;
}

/* Version 4 callers pass no argument, so it is read only under a version 5. */
int ViewUses(int *uses)
{
    table t;
    int rc = load_table(&t);
    if (rc) return rc;
    if (ReturnVersion() / 100 == 5 && uses) *uses = t.uses;
    return t.uses;
}

int UsesLicenseCertificate(void)
{
    table t;
    int status, rc = load_table(&t);
    if (!rc) rc = trial_state(&t, &status);
    if (rc == -4 && status == 10) return -8;
    if (rc) return rc;
    t.uses--;
    return save_table(&t) ? -81 : t.uses;
}

int GetComputerID(char *id)
{
    computer_id(id, 100);
    return 0;
}

int DisplayInstallationID(char *id)
{
    table t;
    int rc = load_table(&t);
    if (rc) return rc;
    snprintf(id, 100, "%016llX", derive(t.start));
    return 0;
}

int RemoveLicense(char *code)
{
    table t;
    int rc = load_table(&t);
    if (rc) return rc;
    if (t.removed) return -4;
    t.removed = 1;
    if (save_table(&t)) return -81;
    unsigned long long h = derive(day_number(0));
    snprintf(code, 21, "%010llu%010llu", h % 10000000000ULL, h / 10000000000ULL % 10000000000ULL);
    return 0;
}

int InstallLicense(const char *unlock_code)
{
    /* Only the vendor makes unlock codes, so none is valid here. */
    return unlock_code && *unlock_code ? -3 : -1;
}

/* The vendor's activation server, which refuses every licence. */
static int activation_server(const char *key, const char *proxy, int port)
{
    if (!key || !*key) return -1;
    if (port > 0 && (!proxy || !*proxy)) return -2;
    return -69;
}

int InternetActivate(const char *key, char *proxy, int port)
{
    return activation_server(key, proxy, port);
}

int ReturnLicense(const char *key, char *proxy, int port)
{
    return activation_server(key, proxy, port);
}

int EnterAuthenticationInformation(char *username, char *password)
{
    if (!username || !*username) return -1;
    snprintf(proxy_username, sizeof proxy_username, "%s", username);
    snprintf(proxy_password, sizeof proxy_password, "%s", password ? password : "");
    return 0;
}

int ExportLicense(const char *licence_number, char *return_code)
{
    /* There is never an activated licence to export. */
    return licence_number && *licence_number ? -4 : -1;
}

int GetActivationMethod(void)
{
    return -4;
}

int GetHostName(char *host)
{
    snprintf(host, 100, "localhost:8085");
    return 0;
}
