/* Stand-in for the "Microsoft Excel Driver (*.xls)" ODBC driver, which Linux has not: a small
 * unixODBC driver that reads the program's .XLS definition files, shipped here as plain text.
 * It serves exactly what XlsFil.vb asks of it: a connection by DBQ=<file>, the sheet list
 * (SQLTables gives "<sheet>$"), and "SELECT * FROM [<sheet>$]" with every cell as text.
 *
 * File format (UTF-8): a line "[Name]" starts the sheet Name; each other line is one row of
 * comma-separated cells ("..." quotes a cell, "" in quotes is a quote); an empty cell is NULL,
 * as an empty Excel cell. Columns are named F1, F2, ... as Excel names them without a header
 * row. Paths may use backslashes and any letter case (as on Windows). Read only. */
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sql.h>
#include <sqlext.h>
#include <sqlucode.h>

typedef unsigned short WC;          /* unixODBC's SQLWCHAR on Linux: UTF-16 */

typedef struct { char **cells; int n; } Row;
typedef struct { char *name; Row *rows; int nrows, ncols; } Sheet;
typedef struct { char msg[512]; char state[6]; } Diag;

typedef struct { int kind; Diag d; } Env;
typedef struct { int kind; Diag d; Sheet *sheets; int nsheets; char path[1024]; int open; } Dbc;
typedef struct {
    int kind; Diag d; Dbc *dbc;
    int ncols; char **colnames; Row *rows; int nrows; int own; /* own: rows were built for SQLTables */
    int cur; int getcol; size_t getoff;
} Stmt;

static void seterr(Diag *d, const char *state, const char *msg)
{
    snprintf(d->state, sizeof d->state, "%s", state);
    snprintf(d->msg, sizeof d->msg, "[xlsodbc] %s", msg);
}

/* ---- UTF-8 / UTF-16 ---- */
static size_t u8to16(const char *s, WC *out, size_t max)   /* returns units needed */
{
    size_t n = 0;
    const unsigned char *p = (const unsigned char *)s;
    while (*p) {
        unsigned cp = *p++;
        if (cp >= 0xF0 && p[0] && p[1] && p[2]) { cp = ((cp & 7) << 18) | ((p[0] & 63) << 12) | ((p[1] & 63) << 6) | (p[2] & 63); p += 3; }
        else if (cp >= 0xE0 && p[0] && p[1]) { cp = ((cp & 15) << 12) | ((p[0] & 63) << 6) | (p[1] & 63); p += 2; }
        else if (cp >= 0xC0 && p[0]) { cp = ((cp & 31) << 6) | (p[0] & 63); p += 1; }
        if (cp >= 0x10000) {
            cp -= 0x10000;
            if (out && n < max) out[n] = (WC)(0xD800 + (cp >> 10));
            n++;
            if (out && n < max) out[n] = (WC)(0xDC00 + (cp & 0x3FF));
            n++;
        } else {
            if (out && n < max) out[n] = (WC)cp;
            n++;
        }
    }
    return n;
}

static char *u16to8(const SQLWCHAR *w, SQLINTEGER len)   /* len in chars, or SQL_NTS */
{
    const WC *s = (const WC *)w;
    size_t i, cap;
    char *out, *o;
    if (!s) return strdup("");
    if (len == SQL_NTS) { len = 0; while (s[len]) len++; }
    cap = (size_t)len * 3 + 1;
    out = o = malloc(cap + 1);
    for (i = 0; i < (size_t)len; i++) {
        unsigned cp = s[i];
        if (cp >= 0xD800 && cp < 0xDC00 && i + 1 < (size_t)len) { cp = 0x10000 + ((cp - 0xD800) << 10) + (s[i + 1] - 0xDC00); i++; }
        if (cp < 0x80) *o++ = (char)cp;
        else if (cp < 0x800) { *o++ = (char)(0xC0 | (cp >> 6)); *o++ = (char)(0x80 | (cp & 63)); }
        else if (cp < 0x10000) { *o++ = (char)(0xE0 | (cp >> 12)); *o++ = (char)(0x80 | ((cp >> 6) & 63)); *o++ = (char)(0x80 | (cp & 63)); }
        else { *o++ = (char)(0xF0 | (cp >> 18)); *o++ = (char)(0x80 | ((cp >> 12) & 63)); *o++ = (char)(0x80 | ((cp >> 6) & 63)); *o++ = (char)(0x80 | (cp & 63)); }
    }
    *o = 0;
    return out;
}

/* Copies s as UTF-16 into buf of bufbytes bytes; *outbytes gets the full length in bytes.
 * Returns SQL_SUCCESS_WITH_INFO when cut. */
static SQLRETURN putw_bytes(const char *s, SQLPOINTER buf, SQLLEN bufbytes, SQLLEN *outbytes)
{
    size_t need = u8to16(s, NULL, 0), room = bufbytes > 0 ? (size_t)bufbytes / 2 : 0;
    if (outbytes) *outbytes = (SQLLEN)(need * 2);
    if (buf && room > 0) {
        size_t k = need < room - 1 ? need : room - 1;
        WC *tmp = malloc((need + 1) * sizeof(WC));
        u8to16(s, tmp, need);
        memcpy(buf, tmp, k * sizeof(WC));
        ((WC *)buf)[k] = 0;
        free(tmp);
    }
    return (buf && need + 1 > room) ? SQL_SUCCESS_WITH_INFO : SQL_SUCCESS;
}

/* ---- the text workbook ---- */
static char *read_cell(char **pp, int *more)
{
    char *p = *pp, *out = malloc(strlen(p) + 1), *o = out;
    while (*p == ' ' || *p == '\t') p++;
    if (*p == '"') {
        p++;
        while (*p) {
            if (*p == '"' && p[1] == '"') { *o++ = '"'; p += 2; }
            else if (*p == '"') { p++; break; }
            else *o++ = *p++;
        }
        while (*p && *p != ',') p++;
    } else {
        while (*p && *p != ',') *o++ = *p++;
        while (o > out && (o[-1] == ' ' || o[-1] == '\t')) o--;
    }
    *o = 0;
    *more = *p == ',';
    if (*more) p++;
    *pp = p;
    return out;
}

static void add_row(Sheet *sh, char *line)
{
    Row r = {0, 0};
    char *p = line;
    int last = 0;
    while (*line) {             /* an empty line is an empty row */
        int more;
        char *c = read_cell(&p, &more);
        r.cells = realloc(r.cells, (r.n + 1) * sizeof(char *));
        if (*c) { r.cells[r.n] = c; last = r.n + 1; } else { r.cells[r.n] = NULL; free(c); }
        r.n++;
        if (!more) break;
    }
    r.n = last;                 /* cells past the last filled one are outside the used range */
    sh->rows = realloc(sh->rows, (sh->nrows + 1) * sizeof(Row));
    sh->rows[sh->nrows++] = r;
    if (r.n > sh->ncols) sh->ncols = r.n;
}

static int load_book(Dbc *c, FILE *f)
{
    char buf[65536];
    Sheet *sh = NULL;
    int first = 1;
    while (fgets(buf, sizeof buf, f)) {
        char *line = buf;
        size_t n;
        if (first && (unsigned char)line[0] == 0xEF && (unsigned char)line[1] == 0xBB && (unsigned char)line[2] == 0xBF) line += 3;
        first = 0;
        n = strlen(line);
        while (n && (line[n - 1] == '\n' || line[n - 1] == '\r')) line[--n] = 0;
        if (line[0] == '[' && n > 1 && line[n - 1] == ']') {
            c->sheets = realloc(c->sheets, (c->nsheets + 1) * sizeof(Sheet));
            sh = &c->sheets[c->nsheets++];
            memset(sh, 0, sizeof *sh);
            line[n - 1] = 0;
            sh->name = strdup(line + 1);
        } else if (sh) add_row(sh, line);
    }
    /* Trailing empty rows are outside Excel's used range. */
    for (int i = 0; i < c->nsheets; i++)
        while (c->sheets[i].nrows && c->sheets[i].rows[c->sheets[i].nrows - 1].n == 0) c->sheets[i].nrows--;
    return 1;
}

/* Opens path with '\' as '/' and each part matched without regard to case, as Windows would. */
static FILE *open_nocase(const char *in)
{
    char path[1024], built[2048] = "";
    char *save = NULL, *part;
    FILE *f;
    size_t i;
    snprintf(path, sizeof path, "%s", in);
    for (i = 0; path[i]; i++) if (path[i] == '\\') path[i] = '/';
    if ((f = fopen(path, "r"))) return f;
    strcpy(built, path[0] == '/' ? "" : ".");
    for (part = strtok_r(path, "/", &save); part; part = strtok_r(NULL, "/", &save)) {
        char cand[2048];
        DIR *d;
        struct dirent *e;
        if (!strcmp(part, ".")) continue;
        snprintf(cand, sizeof cand, "%s/%s", built, part);
        d = opendir(built[0] ? built : "/");
        if (d) {
            while ((e = readdir(d))) if (!strcasecmp(e->d_name, part)) { snprintf(cand, sizeof cand, "%s/%s", built, e->d_name); break; }
            closedir(d);
        }
        snprintf(built, sizeof built, "%s", cand);
    }
    return fopen(built, "r");
}

/* ---- handles ---- */
enum { K_ENV = 1, K_DBC, K_STMT };

SQLRETURN SQL_API SQLAllocHandle(SQLSMALLINT type, SQLHANDLE in, SQLHANDLE *out)
{
    (void)in;
    if (!out) return SQL_ERROR;
    if (type == SQL_HANDLE_ENV) { Env *e = calloc(1, sizeof *e); e->kind = K_ENV; *out = e; return SQL_SUCCESS; }
    if (type == SQL_HANDLE_DBC) { Dbc *c = calloc(1, sizeof *c); c->kind = K_DBC; *out = c; return SQL_SUCCESS; }
    if (type == SQL_HANDLE_STMT) { Stmt *s = calloc(1, sizeof *s); s->kind = K_STMT; s->dbc = in; *out = s; return SQL_SUCCESS; }
    return SQL_ERROR;
}

static void close_cursor(Stmt *s)
{
    if (s->own) {
        for (int i = 0; i < s->nrows; i++) { for (int j = 0; j < s->rows[i].n; j++) free(s->rows[i].cells[j]); free(s->rows[i].cells); }
        free(s->rows);
    }
    if (s->colnames) { for (int i = 0; i < s->ncols; i++) free(s->colnames[i]); free(s->colnames); }
    s->rows = NULL; s->colnames = NULL; s->nrows = s->ncols = 0; s->own = 0; s->cur = -1;
}

static void free_book(Dbc *c)
{
    for (int i = 0; i < c->nsheets; i++) {
        Sheet *sh = &c->sheets[i];
        for (int r = 0; r < sh->nrows; r++) { for (int j = 0; j < sh->rows[r].n; j++) free(sh->rows[r].cells[j]); free(sh->rows[r].cells); }
        free(sh->rows); free(sh->name);
    }
    free(c->sheets); c->sheets = NULL; c->nsheets = 0; c->open = 0;
}

SQLRETURN SQL_API SQLFreeHandle(SQLSMALLINT type, SQLHANDLE h)
{
    if (!h) return SQL_INVALID_HANDLE;
    if (type == SQL_HANDLE_STMT) close_cursor(h);
    if (type == SQL_HANDLE_DBC) free_book(h);
    free(h);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFreeStmt(SQLHSTMT h, SQLUSMALLINT opt)
{
    if (opt == SQL_DROP) return SQLFreeHandle(SQL_HANDLE_STMT, h);
    if (opt == SQL_CLOSE) close_cursor(h);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLCloseCursor(SQLHSTMT h) { close_cursor(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLCancel(SQLHSTMT h) { (void)h; return SQL_SUCCESS; }

SQLRETURN SQL_API SQLSetEnvAttr(SQLHENV h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { (void)h; (void)a; (void)v; (void)l; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetEnvAttr(SQLHENV h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l, SQLINTEGER *o)
{
    (void)h; (void)l;
    if (v) *(SQLINTEGER *)v = (a == SQL_ATTR_ODBC_VERSION) ? SQL_OV_ODBC3 : 0;
    if (o) *o = sizeof(SQLINTEGER);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLSetConnectAttrW(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { (void)h; (void)a; (void)v; (void)l; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetConnectAttrW(SQLHDBC h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l, SQLINTEGER *o)
{
    (void)h;
    if (a == SQL_ATTR_CURRENT_CATALOG) { SQLLEN n; SQLRETURN r = putw_bytes("", v, l, &n); if (o) *o = (SQLINTEGER)n; return r; }
    if (v) *(SQLUINTEGER *)v = (a == SQL_ATTR_AUTOCOMMIT) ? SQL_AUTOCOMMIT_ON : (a == SQL_ATTR_ACCESS_MODE) ? SQL_MODE_READ_ONLY : 0;
    if (o) *o = sizeof(SQLUINTEGER);
    return SQL_SUCCESS;
}
SQLRETURN SQL_API SQLSetStmtAttrW(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l) { (void)h; (void)a; (void)v; (void)l; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLGetStmtAttrW(SQLHSTMT h, SQLINTEGER a, SQLPOINTER v, SQLINTEGER l, SQLINTEGER *o)
{
    (void)h; (void)a; (void)l;
    if (v) *(SQLULEN *)v = 0;
    if (o) *o = sizeof(SQLULEN);
    return SQL_SUCCESS;
}

/* "Driver={...};DBQ=<file>; ReadOnly=True" */
SQLRETURN SQL_API SQLDriverConnectW(SQLHDBC h, SQLHWND wnd, SQLWCHAR *in, SQLSMALLINT inlen, SQLWCHAR *out, SQLSMALLINT outmax, SQLSMALLINT *outlen, SQLUSMALLINT completion)
{
    Dbc *c = h;
    char *cs = u16to8(in, inlen), *p, *q;
    FILE *f;
    (void)wnd; (void)completion;
    c->path[0] = 0;
    for (p = cs; *p; ) {
        char *semi, *eq;
        while (*p == ' ' || *p == ';') p++;
        semi = p;
        eq = strchr(p, '=');
        if (!eq) break;
        if (eq[1] == '{') { semi = strchr(eq, '}'); semi = semi ? strchr(semi, ';') : NULL; }
        else semi = strchr(eq, ';');
        if (!strncasecmp(p, "DBQ", 3) && (p[3] == '=' || p[3] == ' ')) {
            size_t n = semi ? (size_t)(semi - eq - 1) : strlen(eq + 1);
            if (n >= sizeof c->path) n = sizeof c->path - 1;
            memcpy(c->path, eq + 1, n); c->path[n] = 0;
            for (q = c->path + strlen(c->path); q > c->path && q[-1] == ' '; ) *--q = 0;
        }
        if (!semi) break;
        p = semi + 1;
    }
    if (out && outmax > 0) {
        SQLLEN n;
        putw_bytes(cs, out, (SQLLEN)outmax * 2, &n);
        if (outlen) *outlen = (SQLSMALLINT)(n / 2);
    } else if (outlen) *outlen = (SQLSMALLINT)u8to16(cs, NULL, 0);
    free(cs);
    if (!c->path[0]) { seterr(&c->d, "HY000", "no DBQ= in the connection string"); return SQL_ERROR; }
    f = open_nocase(c->path);
    if (!f) { char m[1100]; snprintf(m, sizeof m, "cannot open %s", c->path); seterr(&c->d, "HY000", m); return SQL_ERROR; }
    load_book(c, f);
    fclose(f);
    c->open = 1;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLDisconnect(SQLHDBC h) { free_book(h); return SQL_SUCCESS; }
SQLRETURN SQL_API SQLEndTran(SQLSMALLINT t, SQLHANDLE h, SQLSMALLINT c) { (void)t; (void)h; (void)c; return SQL_SUCCESS; }

/* SQLGetInfo: the strings that callers read, the rest as numbers of the size ODBC gives them. */
SQLRETURN SQL_API SQLGetInfoW(SQLHDBC h, SQLUSMALLINT type, SQLPOINTER v, SQLSMALLINT l, SQLSMALLINT *o)
{
    const char *s = NULL;
    Dbc *c = h;
    static const SQLUSMALLINT shorts[] = {
        SQL_MAX_DRIVER_CONNECTIONS, SQL_MAX_CONCURRENT_ACTIVITIES, SQL_ODBC_API_CONFORMANCE, SQL_ODBC_SAG_CLI_CONFORMANCE,
        SQL_ODBC_SQL_CONFORMANCE, SQL_CONCAT_NULL_BEHAVIOR, SQL_CURSOR_COMMIT_BEHAVIOR, SQL_CURSOR_ROLLBACK_BEHAVIOR,
        SQL_IDENTIFIER_CASE, SQL_MAX_COLUMN_NAME_LEN, SQL_MAX_CURSOR_NAME_LEN, SQL_MAX_SCHEMA_NAME_LEN, SQL_MAX_PROCEDURE_NAME_LEN,
        SQL_MAX_CATALOG_NAME_LEN, SQL_MAX_TABLE_NAME_LEN, SQL_TXN_CAPABLE, SQL_CORRELATION_NAME, SQL_NON_NULLABLE_COLUMNS,
        SQL_FILE_USAGE, SQL_NULL_COLLATION, SQL_GROUP_BY, SQL_QUOTED_IDENTIFIER_CASE, SQL_MAX_COLUMNS_IN_GROUP_BY,
        SQL_MAX_COLUMNS_IN_INDEX, SQL_MAX_COLUMNS_IN_ORDER_BY, SQL_MAX_COLUMNS_IN_SELECT, SQL_MAX_COLUMNS_IN_TABLE,
        SQL_MAX_TABLES_IN_SELECT, SQL_MAX_USER_NAME_LEN, SQL_CATALOG_LOCATION, SQL_ACTIVE_ENVIRONMENTS, SQL_MAX_IDENTIFIER_LEN };
    switch (type) {
    case SQL_DRIVER_NAME: s = "xlsodbc.so"; break;
    case SQL_DRIVER_VER: s = "01.00.0000"; break;
    case SQL_DRIVER_ODBC_VER: s = "03.00"; break;
    case SQL_ODBC_VER: s = "03.00"; break;
    case SQL_DBMS_NAME: s = "EXCEL"; break;
    case SQL_DBMS_VER: s = "08.00.0000"; break;
    case SQL_DATA_SOURCE_NAME: case SQL_SERVER_NAME: case SQL_USER_NAME: case SQL_SCHEMA_TERM: case SQL_PROCEDURE_TERM:
    case SQL_KEYWORDS: case SQL_COLLATION_SEQ: s = ""; break;
    case SQL_DATABASE_NAME: s = c ? c->path : ""; break;
    case SQL_IDENTIFIER_QUOTE_CHAR: s = "`"; break;
    case SQL_CATALOG_NAME_SEPARATOR: s = "."; break;
    case SQL_CATALOG_TERM: s = "DIRECTORY"; break;
    case SQL_TABLE_TERM: s = "TABLE"; break;
    case SQL_SEARCH_PATTERN_ESCAPE: s = "\\"; break;
    case SQL_SPECIAL_CHARACTERS: s = "~@#$%^&*_-+=\\}{\"';:?/><,.![]|"; break;
    case SQL_XOPEN_CLI_YEAR: s = "1995"; break;
    case SQL_DATA_SOURCE_READ_ONLY: s = "Y"; break;
    case SQL_ACCESSIBLE_TABLES: case SQL_ACCESSIBLE_PROCEDURES: case SQL_EXPRESSIONS_IN_ORDERBY: case SQL_MULT_RESULT_SETS:
    case SQL_MULTIPLE_ACTIVE_TXN: case SQL_NEED_LONG_DATA_LEN: case SQL_OUTER_JOINS: case SQL_PROCEDURES: case SQL_ROW_UPDATES:
    case SQL_INTEGRITY: case SQL_MAX_ROW_SIZE_INCLUDES_LONG: case SQL_DESCRIBE_PARAMETER: case SQL_ORDER_BY_COLUMNS_IN_SELECT:
    case SQL_LIKE_ESCAPE_CLAUSE: s = "N"; break;
    case SQL_CATALOG_NAME: case SQL_COLUMN_ALIAS: s = "Y"; break;
    }
    if (s) {
        SQLLEN n;
        SQLRETURN r = putw_bytes(s, v, l, &n);
        if (o) *o = (SQLSMALLINT)n;
        return r;
    }
    for (size_t i = 0; i < sizeof shorts / sizeof shorts[0]; i++)
        if (shorts[i] == type) {
            SQLUSMALLINT val = (type == SQL_IDENTIFIER_CASE || type == SQL_QUOTED_IDENTIFIER_CASE) ? SQL_IC_MIXED
                             : (type == SQL_TXN_CAPABLE) ? SQL_TC_NONE : (type == SQL_MAX_COLUMN_NAME_LEN || type == SQL_MAX_TABLE_NAME_LEN) ? 64 : 0;
            if (v) *(SQLUSMALLINT *)v = val;
            if (o) *o = sizeof val;
            return SQL_SUCCESS;
        }
    if (v) *(SQLUINTEGER *)v = (type == SQL_GETDATA_EXTENSIONS) ? (SQL_GD_ANY_COLUMN | SQL_GD_ANY_ORDER) : 0;
    if (o) *o = sizeof(SQLUINTEGER);
    return SQL_SUCCESS;
}

/* ---- statements ---- */
static char **numbered_names(int n)
{
    char **names = calloc(n ? n : 1, sizeof(char *));
    for (int i = 0; i < n; i++) { char b[16]; snprintf(b, sizeof b, "F%d", i + 1); names[i] = strdup(b); }
    return names;
}

/* SELECT * FROM [Sheet$] | `Sheet$` | Sheet$ */
SQLRETURN SQL_API SQLExecDirectW(SQLHSTMT h, SQLWCHAR *text, SQLINTEGER len)
{
    Stmt *s = h;
    char *sql = u16to8(text, len), *p, name[512];
    size_t n = 0;
    close_cursor(s);
    for (p = sql; *p; p++) if (!strncasecmp(p, "FROM", 4) && (p == sql || isspace((unsigned char)p[-1])) && isspace((unsigned char)p[4])) break;
    if (!*p) { seterr(&s->d, "42000", "only SELECT * FROM [sheet$] is served"); free(sql); return SQL_ERROR; }
    p += 4;
    while (isspace((unsigned char)*p)) p++;
    if (*p == '[' || *p == '`' || *p == '"') {
        char close = *p == '[' ? ']' : *p;
        p++;
        while (*p && *p != close && n < sizeof name - 1) name[n++] = *p++;
    } else while (*p && !isspace((unsigned char)*p) && *p != ';' && n < sizeof name - 1) name[n++] = *p++;
    name[n] = 0;
    free(sql);
    if (n && name[n - 1] == '$') name[--n] = 0;
    if (n >= 2 && name[0] == '\'' && name[n - 1] == '\'') { memmove(name, name + 1, n - 2); name[n - 2] = 0; }
    for (int i = 0; s->dbc && i < s->dbc->nsheets; i++)
        if (!strcasecmp(s->dbc->sheets[i].name, name)) {
            Sheet *sh = &s->dbc->sheets[i];
            s->ncols = sh->ncols ? sh->ncols : 1;
            s->colnames = numbered_names(s->ncols);
            s->rows = sh->rows; s->nrows = sh->nrows; s->own = 0; s->cur = -1;
            return SQL_SUCCESS;
        }
    {
        char m[600];
        snprintf(m, sizeof m, "no sheet '%s'", name);
        seterr(&s->d, "42S02", m);
    }
    return SQL_ERROR;
}

SQLRETURN SQL_API SQLTablesW(SQLHSTMT h, SQLWCHAR *cat, SQLSMALLINT cl, SQLWCHAR *sch, SQLSMALLINT sl, SQLWCHAR *tab, SQLSMALLINT tl, SQLWCHAR *typ, SQLSMALLINT yl)
{
    Stmt *s = h;
    static const char *cols[] = { "TABLE_CAT", "TABLE_SCHEM", "TABLE_NAME", "TABLE_TYPE", "REMARKS" };
    (void)cat; (void)cl; (void)sch; (void)sl; (void)tab; (void)tl; (void)typ; (void)yl;
    close_cursor(s);
    s->ncols = 5;
    s->colnames = calloc(5, sizeof(char *));
    for (int i = 0; i < 5; i++) s->colnames[i] = strdup(cols[i]);
    s->own = 1; s->cur = -1;
    s->nrows = s->dbc ? s->dbc->nsheets : 0;
    s->rows = calloc(s->nrows ? s->nrows : 1, sizeof(Row));
    for (int i = 0; i < s->nrows; i++) {
        char *nm = malloc(strlen(s->dbc->sheets[i].name) + 2);
        sprintf(nm, "%s$", s->dbc->sheets[i].name);
        s->rows[i].n = 5;
        s->rows[i].cells = calloc(5, sizeof(char *));
        s->rows[i].cells[0] = strdup(s->dbc->path);
        s->rows[i].cells[2] = nm;
        s->rows[i].cells[3] = strdup("SYSTEM TABLE");
    }
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLNumResultCols(SQLHSTMT h, SQLSMALLINT *n) { if (n) *n = (SQLSMALLINT)((Stmt *)h)->ncols; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLRowCount(SQLHSTMT h, SQLLEN *n) { (void)h; if (n) *n = -1; return SQL_SUCCESS; }
SQLRETURN SQL_API SQLMoreResults(SQLHSTMT h) { (void)h; return SQL_NO_DATA; }

SQLRETURN SQL_API SQLDescribeColW(SQLHSTMT h, SQLUSMALLINT col, SQLWCHAR *name, SQLSMALLINT max, SQLSMALLINT *namelen,
                                  SQLSMALLINT *type, SQLULEN *size, SQLSMALLINT *digits, SQLSMALLINT *nullable)
{
    Stmt *s = h;
    SQLLEN n;
    if (col < 1 || col > s->ncols) { seterr(&s->d, "07009", "bad column number"); return SQL_ERROR; }
    putw_bytes(s->colnames[col - 1], name, (SQLLEN)max * 2, &n);
    if (namelen) *namelen = (SQLSMALLINT)(n / 2);
    if (type) *type = SQL_WVARCHAR;
    if (size) *size = 255;
    if (digits) *digits = 0;
    if (nullable) *nullable = SQL_NULLABLE;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLColAttributeW(SQLHSTMT h, SQLUSMALLINT col, SQLUSMALLINT field, SQLPOINTER cv, SQLSMALLINT max, SQLSMALLINT *len, SQLLEN *num)
{
    Stmt *s = h;
    const char *str = NULL;
    SQLLEN val = 0;
    if (field == SQL_DESC_COUNT) { if (num) *num = s->ncols; return SQL_SUCCESS; }
    if (col < 1 || col > s->ncols) { seterr(&s->d, "07009", "bad column number"); return SQL_ERROR; }
    switch (field) {
    case SQL_DESC_NAME: case SQL_DESC_LABEL: case SQL_DESC_BASE_COLUMN_NAME: case SQL_COLUMN_NAME: str = s->colnames[col - 1]; break;
    case SQL_DESC_TYPE_NAME: str = "VARCHAR"; break;
    case SQL_DESC_TABLE_NAME: case SQL_DESC_BASE_TABLE_NAME: case SQL_DESC_SCHEMA_NAME: case SQL_DESC_CATALOG_NAME:
    case SQL_DESC_LITERAL_PREFIX: case SQL_DESC_LITERAL_SUFFIX: case SQL_DESC_LOCAL_TYPE_NAME: str = ""; break;
    case SQL_DESC_TYPE: case SQL_DESC_CONCISE_TYPE: val = SQL_WVARCHAR; break;
    case SQL_DESC_LENGTH: case SQL_DESC_DISPLAY_SIZE: case SQL_COLUMN_LENGTH: case SQL_COLUMN_PRECISION: case SQL_DESC_PRECISION: val = 255; break;
    case SQL_DESC_OCTET_LENGTH: val = 510; break;
    case SQL_DESC_NULLABLE: val = SQL_NULLABLE; break;
    case SQL_DESC_SEARCHABLE: val = SQL_PRED_SEARCHABLE; break;
    case SQL_DESC_UPDATABLE: val = SQL_ATTR_READONLY; break;
    case SQL_DESC_UNSIGNED: val = SQL_TRUE; break;
    case SQL_DESC_CASE_SENSITIVE: val = SQL_TRUE; break;
    default: val = 0;
    }
    if (str) {
        SQLLEN n;
        SQLRETURN r = putw_bytes(str, cv, max, &n);
        if (len) *len = (SQLSMALLINT)n;
        return r;
    }
    if (num) *num = val;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFetch(SQLHSTMT h)
{
    Stmt *s = h;
    if (!s->colnames) { seterr(&s->d, "24000", "no open cursor"); return SQL_ERROR; }
    s->getcol = 0; s->getoff = 0;
    if (s->cur + 1 >= s->nrows) { s->cur = s->nrows; return SQL_NO_DATA; }
    s->cur++;
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLFetchScroll(SQLHSTMT h, SQLSMALLINT dir, SQLLEN off)
{
    (void)off;
    if (dir != SQL_FETCH_NEXT) { seterr(&((Stmt *)h)->d, "HYC00", "forward only"); return SQL_ERROR; }
    return SQLFetch(h);
}

/* Text in pieces: each call goes on where the last stopped, SQL_NO_DATA once all is read. */
SQLRETURN SQL_API SQLGetData(SQLHSTMT h, SQLUSMALLINT col, SQLSMALLINT ctype, SQLPOINTER buf, SQLLEN max, SQLLEN *ind)
{
    Stmt *s = h;
    const char *cell;
    Row *r;
    if (s->cur < 0 || s->cur >= s->nrows) { seterr(&s->d, "24000", "no current row"); return SQL_ERROR; }
    if (col < 1 || col > s->ncols) { seterr(&s->d, "07009", "bad column number"); return SQL_ERROR; }
    r = &s->rows[s->cur];
    cell = col <= r->n ? r->cells[col - 1] : NULL;
    if (s->getcol != col) { s->getcol = col; s->getoff = 0; }
    if (!cell) {
        if (s->getoff) return SQL_NO_DATA;
        s->getoff = 1;
        if (ind) *ind = SQL_NULL_DATA;
        return SQL_SUCCESS;
    }
    if (ctype == SQL_C_WCHAR || ctype == SQL_C_DEFAULT) {
        size_t need = u8to16(cell, NULL, 0), room = max > 0 ? (size_t)max / 2 : 0, left, k;
        WC *all;
        if (s->getoff > need || (s->getoff == need && need > 0)) return SQL_NO_DATA;
        if (s->getoff == need) { s->getoff = need + 1; }   /* empty text, read once */
        all = malloc((need + 1) * sizeof(WC));
        u8to16(cell, all, need);
        left = s->getoff > need ? 0 : need - s->getoff;
        if (ind) *ind = (SQLLEN)(left * 2);
        if (room == 0) { free(all); return SQL_SUCCESS_WITH_INFO; }
        k = left < room - 1 ? left : room - 1;
        memcpy(buf, all + (s->getoff > need ? need : s->getoff), k * sizeof(WC));
        ((WC *)buf)[k] = 0;
        free(all);
        if (s->getoff <= need) s->getoff += k;
        if (k < left) { seterr(&s->d, "01004", "string data, right truncated"); return SQL_SUCCESS_WITH_INFO; }
        if (s->getoff == need) s->getoff = need + 1;
        return SQL_SUCCESS;
    }
    if (ctype == SQL_C_CHAR) {
        size_t need = strlen(cell), room = max > 0 ? (size_t)max : 0, left, k;
        if (s->getoff > need) return SQL_NO_DATA;
        left = need - s->getoff;
        if (ind) *ind = (SQLLEN)left;
        if (room == 0) return SQL_SUCCESS_WITH_INFO;
        k = left < room - 1 ? left : room - 1;
        memcpy(buf, cell + s->getoff, k);
        ((char *)buf)[k] = 0;
        s->getoff += k;
        if (k < left) { seterr(&s->d, "01004", "string data, right truncated"); return SQL_SUCCESS_WITH_INFO; }
        s->getoff = need + 1;
        return SQL_SUCCESS;
    }
    /* Numbers: the text read as a number. */
    s->getoff = 1;
    switch (ctype) {
    case SQL_C_DOUBLE: *(double *)buf = atof(cell); if (ind) *ind = sizeof(double); return SQL_SUCCESS;
    case SQL_C_FLOAT: *(float *)buf = (float)atof(cell); if (ind) *ind = sizeof(float); return SQL_SUCCESS;
    case SQL_C_LONG: case SQL_C_SLONG: case SQL_C_ULONG: *(SQLINTEGER *)buf = (SQLINTEGER)strtol(cell, NULL, 0); if (ind) *ind = 4; return SQL_SUCCESS;
    case SQL_C_SHORT: case SQL_C_SSHORT: case SQL_C_USHORT: *(SQLSMALLINT *)buf = (SQLSMALLINT)strtol(cell, NULL, 0); if (ind) *ind = 2; return SQL_SUCCESS;
    case SQL_C_SBIGINT: case SQL_C_UBIGINT: *(long long *)buf = strtoll(cell, NULL, 0); if (ind) *ind = 8; return SQL_SUCCESS;
    }
    seterr(&s->d, "07006", "restricted data type conversion");
    return SQL_ERROR;
}

static Diag *diag_of(SQLSMALLINT type, SQLHANDLE h)
{
    if (!h) return NULL;
    if (type == SQL_HANDLE_ENV) return &((Env *)h)->d;
    if (type == SQL_HANDLE_DBC) return &((Dbc *)h)->d;
    if (type == SQL_HANDLE_STMT) return &((Stmt *)h)->d;
    return NULL;
}

SQLRETURN SQL_API SQLGetDiagRecW(SQLSMALLINT type, SQLHANDLE h, SQLSMALLINT rec, SQLWCHAR *state, SQLINTEGER *native,
                                 SQLWCHAR *msg, SQLSMALLINT max, SQLSMALLINT *len)
{
    Diag *d = diag_of(type, h);
    SQLLEN n;
    if (!d || rec != 1 || !d->state[0]) return SQL_NO_DATA;
    if (state) putw_bytes(d->state, state, 12, &n);
    if (native) *native = 0;
    putw_bytes(d->msg, msg, (SQLLEN)max * 2, &n);
    if (len) *len = (SQLSMALLINT)(n / 2);
    return SQL_SUCCESS;
}

SQLRETURN SQL_API SQLGetDiagFieldW(SQLSMALLINT type, SQLHANDLE h, SQLSMALLINT rec, SQLSMALLINT id, SQLPOINTER v, SQLSMALLINT max, SQLSMALLINT *len)
{
    Diag *d = diag_of(type, h);
    SQLLEN n;
    if (!d) return SQL_INVALID_HANDLE;
    if (id == SQL_DIAG_NUMBER) { if (v) *(SQLINTEGER *)v = d->state[0] ? 1 : 0; return SQL_SUCCESS; }
    if (rec != 1 || !d->state[0]) return SQL_NO_DATA;
    if (id == SQL_DIAG_SQLSTATE) { SQLRETURN r = putw_bytes(d->state, v, max, &n); if (len) *len = (SQLSMALLINT)n; return r; }
    if (id == SQL_DIAG_MESSAGE_TEXT) { SQLRETURN r = putw_bytes(d->msg, v, max, &n); if (len) *len = (SQLSMALLINT)n; return r; }
    if (id == SQL_DIAG_NATIVE) { if (v) *(SQLINTEGER *)v = 0; return SQL_SUCCESS; }
    return SQL_NO_DATA;
}
