/* Stand-in for the book-directory CD library vlbapi.dll, not the real library: it reads "the CD"
 * from the folder given to _VLB_OpenSession and a database <name>.txt in it, a plain text file of
 * the stand-in's own: documents separated by blank lines, each line "<field code>=<value>", lines
 * starting with # ignored. "IS=<number>" finds the documents whose ISBN (field 4100) or EAN
 * (field 12306) is that number. Return codes are those of the VLB_ERROR constants in clsVLBAPI.
 * Build: gcc -shared -fPIC -o libvlbapi.so vlbapi.c (Mono finds it for DllImport("vlbapi.dll")). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define VLB_ERROR_INVALIDPARAMS 1
#define VLB_ERROR_CANNOTOPENDATABASE 3
#define VLB_ERROR_TOOMANYSEARCHES 4
#define VLB_ERROR_EXPRESSIONERROR 5
#define VLB_ERROR_NOTAVAILABLEFIELD 6
#define VLB_ERROR_INVALIDPOSITION 13
#define MAX_SESSIONS 32
#define MAX_SEARCHES 16
#define MAX_FIELDS 64
#define FIELD_ISBN 4100
#define FIELD_EAN 12306

typedef struct { int code; char *value; } Field;
typedef struct { int count; Field fields[MAX_FIELDS]; } Document;
typedef struct { int used; int count; int *docs; } Search;
typedef struct {
    int used;
    char path[1024];
    Document *docs;
    int ndocs;
    int open;
    Search searches[MAX_SEARCHES];
} VlbSession;

static VlbSession sessions[MAX_SESSIONS];

static VlbSession *get_session(int s)
{
    if (s < 1 || s > MAX_SESSIONS || !sessions[s - 1].used) return NULL;
    return &sessions[s - 1];
}

static Search *get_search(VlbSession *ses, int h)
{
    if (ses == NULL || h < 1 || h > MAX_SEARCHES || !ses->searches[h - 1].used) return NULL;
    return &ses->searches[h - 1];
}

static void free_docs(VlbSession *ses)
{
    for (int d = 0; d < ses->ndocs; d++)
        for (int f = 0; f < ses->docs[d].count; f++) free(ses->docs[d].fields[f].value);
    free(ses->docs);
    ses->docs = NULL;
    ses->ndocs = 0;
    ses->open = 0;
}

static void copy_out(char *buffer, int size, const char *text)
{
    if (buffer == NULL || size <= 0) return;
    strncpy(buffer, text, size - 1);
    buffer[size - 1] = '\0';
}

static void strip(char *s)
{
    size_t n = strlen(s);
    while (n > 0 && (s[n - 1] == '\n' || s[n - 1] == '\r' || s[n - 1] == ' ')) s[--n] = '\0';
}

int _VLB_OpenSession(const char *CdPath, const char *UserID, const char *Passwort, int *Session)
{
    (void)UserID; (void)Passwort;
    if (CdPath == NULL || Session == NULL) return VLB_ERROR_INVALIDPARAMS;
    for (int i = 0; i < MAX_SESSIONS; i++) {
        if (!sessions[i].used) {
            memset(&sessions[i], 0, sizeof(sessions[i]));
            sessions[i].used = 1;
            /* The program hands over Windows paths ending in a backslash. */
            snprintf(sessions[i].path, sizeof(sessions[i].path), "%s", CdPath);
            for (char *p = sessions[i].path; *p; p++) if (*p == '\\') *p = '/';
            *Session = i + 1;
            return 0;
        }
    }
    return VLB_ERROR_TOOMANYSEARCHES;
}

int _VLB_GetDiscVersion(int Session, char *Buffer, int BuffSize)
{
    if (get_session(Session) == NULL) return VLB_ERROR_INVALIDPARAMS;
    copy_out(Buffer, BuffSize, "stand-in 1.0");
    return 0;
}

int _VLB_OpenDatabase(int Session, const char *DatabaseName)
{
    VlbSession *ses = get_session(Session);
    if (ses == NULL || DatabaseName == NULL) return VLB_ERROR_INVALIDPARAMS;
    char file[2048];
    size_t n = strlen(ses->path);
    snprintf(file, sizeof(file), "%s%s%s.txt", ses->path, (n > 0 && ses->path[n - 1] != '/') ? "/" : "", DatabaseName);
    FILE *fp = fopen(file, "r");
    if (fp == NULL) return VLB_ERROR_CANNOTOPENDATABASE;
    free_docs(ses);
    char line[4096];
    int in_doc = 0;
    while (fgets(line, sizeof(line), fp)) {
        strip(line);
        if (line[0] == '#') continue;
        if (line[0] == '\0') { in_doc = 0; continue; }
        char *eq = strchr(line, '=');
        if (eq == NULL) continue;
        if (!in_doc) {
            ses->docs = realloc(ses->docs, sizeof(Document) * (ses->ndocs + 1));
            ses->docs[ses->ndocs++].count = 0;
            in_doc = 1;
        }
        Document *doc = &ses->docs[ses->ndocs - 1];
        if (doc->count < MAX_FIELDS) {
            *eq = '\0';
            doc->fields[doc->count].code = atoi(line);
            doc->fields[doc->count].value = strdup(eq + 1);
            doc->count++;
        }
    }
    fclose(fp);
    ses->open = 1;
    return 0;
}

static const char *find_field(Document *doc, int code)
{
    for (int f = 0; f < doc->count; f++)
        if (doc->fields[f].code == code) return doc->fields[f].value;
    return NULL;
}

int _VLB_OpenSearch(int Session, const char *SearchExpression, int *hSearch)
{
    VlbSession *ses = get_session(Session);
    if (ses == NULL || SearchExpression == NULL || hSearch == NULL) return VLB_ERROR_INVALIDPARAMS;
    if (!ses->open) return VLB_ERROR_CANNOTOPENDATABASE;
    if (strncmp(SearchExpression, "IS=", 3) != 0) return VLB_ERROR_EXPRESSIONERROR;
    char number[64];
    int n = 0;
    for (const char *p = SearchExpression + 3; *p && n < 63; p++) if (*p != '-' && *p != ' ') number[n++] = *p;
    number[n] = '\0';
    for (int h = 0; h < MAX_SEARCHES; h++) {
        Search *s = &ses->searches[h];
        if (s->used) continue;
        s->used = 1;
        s->count = 0;
        s->docs = malloc(sizeof(int) * (ses->ndocs + 1));
        for (int d = 0; d < ses->ndocs; d++) {
            const char *isbn = find_field(&ses->docs[d], FIELD_ISBN), *ean = find_field(&ses->docs[d], FIELD_EAN);
            if ((isbn && strcmp(isbn, number) == 0) || (ean && strcmp(ean, number) == 0)) s->docs[s->count++] = d;
        }
        *hSearch = h + 1;
        return 0;
    }
    return VLB_ERROR_TOOMANYSEARCHES;
}

int _VLB_CloseSearch(int Session, int hSearch)
{
    Search *s = get_search(get_session(Session), hSearch);
    if (s == NULL) return VLB_ERROR_INVALIDPARAMS;
    free(s->docs);
    s->docs = NULL;
    s->used = 0;
    return 0;
}

int _VLB_CloseSession(int Session)
{
    VlbSession *ses = get_session(Session);
    if (ses == NULL) return VLB_ERROR_INVALIDPARAMS;
    for (int h = 1; h <= MAX_SEARCHES; h++) if (ses->searches[h - 1].used) _VLB_CloseSearch(Session, h);
    free_docs(ses);
    ses->used = 0;
    return 0;
}

int _VLB_QueryNumDocuments(int Session, int hSearch, int *pNumDocuments)
{
    Search *s = get_search(get_session(Session), hSearch);
    if (s == NULL || pNumDocuments == NULL) return VLB_ERROR_INVALIDPARAMS;
    *pNumDocuments = s->count;
    return 0;
}

static Document *get_document(int Session, int hSearch, int index, int *err)
{
    VlbSession *ses = get_session(Session);
    Search *s = get_search(ses, hSearch);
    if (s == NULL) { *err = VLB_ERROR_INVALIDPARAMS; return NULL; }
    if (index < 0 || index >= s->count) { *err = VLB_ERROR_INVALIDPOSITION; return NULL; }
    return &ses->docs[s->docs[index]];
}

int _VLB_QueryNumFields(int Session, int hSearch, int hDocumentIndex, int *NumFields)
{
    int err = 0;
    Document *doc = get_document(Session, hSearch, hDocumentIndex, &err);
    if (doc == NULL) return err;
    *NumFields = doc->count;
    return 0;
}

int _VLB_QueryFieldCode(int Session, int hSearch, int hDocumentIndex, int FieldIndex, int *VLBFieldNr)
{
    int err = 0;
    Document *doc = get_document(Session, hSearch, hDocumentIndex, &err);
    if (doc == NULL) return err;
    if (FieldIndex < 0 || FieldIndex >= doc->count) return VLB_ERROR_INVALIDPOSITION;
    *VLBFieldNr = doc->fields[FieldIndex].code;
    return 0;
}

int _VLB_QueryCell(int Session, int hSearch, int hDocumentIndex, int Field, char *buffer, int BufferSize)
{
    int err = 0;
    copy_out(buffer, BufferSize, "");
    Document *doc = get_document(Session, hSearch, hDocumentIndex, &err);
    if (doc == NULL) return err;
    const char *value = find_field(doc, Field);
    if (value == NULL) return VLB_ERROR_NOTAVAILABLEFIELD;
    copy_out(buffer, BufferSize, value);
    return 0;
}
