/*
 * Stand-in for the native edits engine that TaldaDor.Edits.APIWrapper loads (libEditEngine.so).
 * A metafile is a text file of SQL that creates and fills the engine's tables; it is loaded into an
 * in-memory SQLite database. Edit logic is not interpreted: an edit fails when one of its fields
 * (EE_EditFieldsPivot) is blank in the record at the layout's positions (EE_LayoutFieldsPivot).
 */
#include <sqlite3.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef void (*TableStructureCb)(void *obj, const char *table, int column_order, const char *name,
    const char *type, const char *nullability, int is_trigger_field, const char *default_value,
    const char *check_limit_to_list, const char *check_between);
typedef void (*TableNameCb)(void *obj, const char *table);
typedef void (*ReadDataCb)(void *obj, const char *table, int pkey, int col_order, const char *name,
    const char *type, const char *value);
typedef void (*PKeysCb)(void *obj, const char *table, int pkey);
typedef void (*EditResultCb)(void *obj, const char *edit_tag, const char *edit_name, const char *admin_code,
    const char *error_type, const char *message);
typedef void (*EditFieldCb)(void *obj, int pkey, int start_pos, int field_number, int field_order,
    const char *field_name, const char *display_name, int field_length, const char *data_type, const char *value);
typedef void (*DebugFieldCb)(void *obj, const char *field_name);

typedef struct Cursor {
    char *name;
    int rows, cols, pos;
    char **names, **types, **values;
    struct Cursor *next;
} Cursor;

typedef struct {
    sqlite3 *db;
    Cursor *cursors;
    char *layout, *record;
} Metafile;

static Metafile *metafiles;
static int metafile_count;
static char **errors;
static int error_count;

static void clear_errors(void)
{
    for (int i = 0; i < error_count; i++) free(errors[i]);
    error_count = 0;
}

static int add_error(const char *format, ...)
{
    char buffer[1000];
    va_list args;
    va_start(args, format);
    vsnprintf(buffer, sizeof buffer, format, args);
    va_end(args);
    errors = realloc(errors, (error_count + 1) * sizeof *errors);
    errors[error_count++] = strdup(buffer);
    return 1;
}

static Metafile *metafile(int index)
{
    if (index < 0 || index >= metafile_count || !metafiles[index].db) {
        add_error("No metafile is open with index %d", index);
        return NULL;
    }
    return &metafiles[index];
}

static char *copy(const char *text) { return strdup(text ? text : ""); }

static void replace(char **target, const char *text)
{
    free(*target);
    *target = copy(text);
}

/* Prepares sql with up to two text parameters; NULL on error, with SQLite's message as an engine error. */
static sqlite3_stmt *prepare(Metafile *m, const char *sql, const char *first, const char *second)
{
    sqlite3_stmt *stmt;
    if (sqlite3_prepare_v2(m->db, sql, -1, &stmt, NULL) != SQLITE_OK) {
        add_error("%s", sqlite3_errmsg(m->db));
        return NULL;
    }
    if (first) sqlite3_bind_text(stmt, 1, first, -1, SQLITE_TRANSIENT);
    if (second) sqlite3_bind_text(stmt, 2, second, -1, SQLITE_TRANSIENT);
    return stmt;
}

static int exists(Metafile *m, const char *sql, const char *first, const char *second)
{
    sqlite3_stmt *stmt = prepare(m, sql, first, second);
    int found = stmt && sqlite3_step(stmt) == SQLITE_ROW;
    sqlite3_finalize(stmt);
    return found;
}

static const char *text(sqlite3_stmt *stmt, int col)
{
    const char *value = (const char *)sqlite3_column_text(stmt, col);
    return value ? value : "";
}

static const char *decltype_of(sqlite3_stmt *stmt, int col)
{
    const char *type = sqlite3_column_decltype(stmt, col);
    return type ? type : "";
}

int Edit_Initialize(int *index, const char *file_name, char *err_buffer, int err_length, int *version)
{
    Metafile m = { 0 };
    char *sql = NULL, *message = NULL;
    long size;
    char *path = copy(file_name), *slash;
    while ((slash = strchr(path, '\\'))) *slash = '/'; /* Windows paths, as the program builds them */
    FILE *f = fopen(path, "rb");
    free(path);
    clear_errors();
    *index = -1;
    if (!f) {
        add_error("Cannot open metafile %s", file_name);
    } else {
        fseek(f, 0, SEEK_END);
        size = ftell(f);
        rewind(f);
        sql = calloc(size + 1, 1);
        if (fread(sql, 1, size, f) != (size_t)size) add_error("Cannot read metafile %s", file_name);
        fclose(f);
    }
    if (!error_count) {
        sqlite3_open(":memory:", &m.db);
        if (sqlite3_exec(m.db, sql, NULL, NULL, &message) != SQLITE_OK
            || sqlite3_exec(m.db, "CREATE TEMP TABLE Suppressed (EditSetTag TEXT, EditTag TEXT)", NULL, NULL, &message) != SQLITE_OK) {
            add_error("Cannot load metafile %s: %s", file_name, message);
            sqlite3_free(message);
            sqlite3_close(m.db);
        }
    }
    free(sql);
    if (error_count) {
        snprintf(err_buffer, err_length, "%s", errors[0]);
        return 1;
    }
    sqlite3_stmt *stmt = prepare(&m, "PRAGMA user_version", NULL, NULL);
    sqlite3_step(stmt);
    *version = sqlite3_column_int(stmt, 0);
    sqlite3_finalize(stmt);
    metafiles = realloc(metafiles, (metafile_count + 1) * sizeof *metafiles);
    metafiles[metafile_count] = m;
    *index = metafile_count++;
    snprintf(err_buffer, err_length, "%s", "");
    return 0;
}

int Edit_GetEngineErrorsCount(int index, int *count)
{
    *count = error_count;
    return 0;
}

int Edit_GetEngineErrorByIndex(int index, int error_index, char *buffer, int length)
{
    if (error_index < 1 || error_index > error_count) return 1;
    snprintf(buffer, length, "%s", errors[error_index - 1]);
    return 0;
}

/* Cursors: the whole result is read when the cursor opens. */

static Cursor **find_cursor(Metafile *m, const char *name)
{
    Cursor **c = &m->cursors;
    while (*c && strcmp((*c)->name, name) != 0) c = &(*c)->next;
    return c;
}

int Edit_CloseCursor(int index, const char *name)
{
    Metafile *m = metafile(index);
    Cursor **link = m ? find_cursor(m, name) : NULL, *c;
    if (!link || !*link) return 1;
    c = *link;
    *link = c->next;
    for (int i = 0; i < c->cols; i++) {
        free(c->names[i]);
        free(c->types[i]);
    }
    for (int i = 0; i < c->rows * c->cols; i++) free(c->values[i]);
    free(c->names);
    free(c->types);
    free(c->values);
    free(c->name);
    free(c);
    return 0;
}

int Edit_OpenCursor(int index, const char *name, const char *sql)
{
    Metafile *m;
    sqlite3_stmt *stmt;
    Cursor *c;
    clear_errors();
    if (!(m = metafile(index)) || !(stmt = prepare(m, sql, NULL, NULL))) return 1;
    Edit_CloseCursor(index, name);
    c = calloc(1, sizeof *c);
    c->name = copy(name);
    c->cols = sqlite3_column_count(stmt);
    c->names = calloc(c->cols, sizeof *c->names);
    c->types = calloc(c->cols, sizeof *c->types);
    for (int i = 0; i < c->cols; i++) {
        c->names[i] = copy(sqlite3_column_name(stmt, i));
        c->types[i] = copy(decltype_of(stmt, i));
    }
    int rc;
    while ((rc = sqlite3_step(stmt)) == SQLITE_ROW) {
        c->values = realloc(c->values, (c->rows + 1) * c->cols * sizeof *c->values);
        for (int i = 0; i < c->cols; i++) c->values[c->rows * c->cols + i] = copy(text(stmt, i));
        c->rows++;
    }
    if (rc != SQLITE_DONE) add_error("%s", sqlite3_errmsg(m->db));
    sqlite3_finalize(stmt);
    c->next = m->cursors;
    m->cursors = c;
    return error_count ? 1 : 0;
}

static Cursor *cursor(int index, const char *name)
{
    Metafile *m = metafile(index);
    Cursor *c = m ? *find_cursor(m, name) : NULL;
    if (m && !c) add_error("No cursor %s is open", name);
    return c;
}

int Edit_CursorRowCount(int index, const char *name, int *count)
{
    Cursor *c = cursor(index, name);
    if (!c) return 1;
    *count = c->rows;
    return 0;
}

int Edit_CursorColCount(int index, const char *name, int *count)
{
    Cursor *c = cursor(index, name);
    if (!c) return 1;
    *count = c->cols;
    return 0;
}

int Edit_CursorNext(int index, const char *name)
{
    Cursor *c = cursor(index, name);
    if (!c) return 1;
    if (c->pos < c->rows) c->pos++;
    return 0;
}

/* Calls back each column of the current row; past the last row, each column with an empty value. */
int Edit_ReadCursorData(int index, const char *name, void *obj, ReadDataCb callback)
{
    Cursor *c = cursor(index, name);
    if (!c) return 1;
    for (int i = 0; i < c->cols; i++)
        callback(obj, name, c->pos + 1, i + 1, c->names[i], c->types[i],
            c->pos < c->rows ? c->values[c->pos * c->cols + i] : "");
    return 0;
}

/* Tables */

int Edit_GetTableNames(int index, void *obj, TableNameCb callback)
{
    Metafile *m = metafile(index);
    sqlite3_stmt *stmt = m ? prepare(m, "SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY rowid", NULL, NULL) : NULL;
    if (!stmt) return 1;
    while (sqlite3_step(stmt) == SQLITE_ROW) callback(obj, text(stmt, 0));
    sqlite3_finalize(stmt);
    return 0;
}

int Edit_GetTableStructure(int index, const char *table, void *obj, TableStructureCb callback)
{
    Metafile *m = metafile(index);
    sqlite3_stmt *stmt = m ? prepare(m, "SELECT cid, name, type, \"notnull\", dflt_value FROM pragma_table_info(?)", table, NULL) : NULL;
    int columns = 0;
    if (!stmt) return 1;
    for (; sqlite3_step(stmt) == SQLITE_ROW; columns++)
        callback(obj, table, sqlite3_column_int(stmt, 0) + 1, text(stmt, 1), text(stmt, 2),
            sqlite3_column_int(stmt, 3) ? "NOT NULL" : "NULLABLE", 0, text(stmt, 4), "", "");
    sqlite3_finalize(stmt);
    return columns ? 0 : add_error("No table %s in the metafile", table);
}

int Edit_GetPKeys(int index, const char *table, const char *condition, void *obj, PKeysCb callback)
{
    Metafile *m = metafile(index);
    char *sql = sqlite3_mprintf("SELECT PKey FROM \"%w\" ORDER BY PKey", table);
    sqlite3_stmt *stmt = m ? prepare(m, sql, NULL, NULL) : NULL;
    sqlite3_free(sql);
    if (!stmt) return 1;
    while (sqlite3_step(stmt) == SQLITE_ROW) callback(obj, table, sqlite3_column_int(stmt, 0));
    sqlite3_finalize(stmt);
    return 0;
}

int Edit_ReadData(int index, const char *table, int pkey, void *obj, ReadDataCb callback)
{
    Metafile *m = metafile(index);
    char *sql = sqlite3_mprintf("SELECT * FROM \"%w\" WHERE PKey = ?", table);
    sqlite3_stmt *stmt = m ? prepare(m, sql, NULL, NULL) : NULL;
    sqlite3_free(sql);
    if (!stmt) return 1;
    sqlite3_bind_int(stmt, 1, pkey);
    int found = sqlite3_step(stmt) == SQLITE_ROW;
    for (int i = 0; found && i < sqlite3_column_count(stmt); i++)
        callback(obj, table, pkey, i + 1, sqlite3_column_name(stmt, i), decltype_of(stmt, i), text(stmt, i));
    sqlite3_finalize(stmt);
    return found ? 0 : add_error("No row with PKey %d in %s", pkey, table);
}

/* Edits */

static const char *EDIT_FIELDS =
    "SELECT f.PKey, l.StartPos, f.FieldNumber, f.FieldName, f.FieldLength, f.DataType"
    " FROM EE_Edits e JOIN EE_EditFieldsPivot p ON p.EditPKey = e.PKey JOIN EE_Fields f ON f.PKey = p.FieldPKey"
    " JOIN EE_LayoutFieldsPivot l ON l.FieldPKey = f.PKey JOIN EE_Layouts y ON y.PKey = l.LayoutPKey"
    " WHERE e.EditTag = ? AND y.LayoutTag = ? ORDER BY p.PKey";

static int layout_exists(Metafile *m, const char *layout)
{
    return exists(m, "SELECT 1 FROM EE_Layouts WHERE LayoutTag = ?", layout, NULL)
        || add_error("No layout %s in the metafile", layout) == 0;
}

/* The field's characters of the record, blank past its end. */
static void field_value(const char *record, int start, int length, char *value)
{
    int size = (int)strlen(record);
    for (int i = 0; i < length; i++) value[i] = start - 1 + i < size ? record[start - 1 + i] : ' ';
    value[length] = 0;
}

static int is_blank(const char *value)
{
    return strspn(value, " ") == strlen(value);
}

/* Fails (1) when one of the edit's fields is blank in the record; calls field_callback for each field. */
static int edit_fails(Metafile *m, const char *edit_tag, const char *layout, const char *record,
    void *obj, DebugFieldCb field_callback)
{
    sqlite3_stmt *stmt = prepare(m, EDIT_FIELDS, edit_tag, layout);
    int fails = 0;
    while (stmt && sqlite3_step(stmt) == SQLITE_ROW) {
        char *value = malloc(sqlite3_column_int(stmt, 4) + 1);
        field_value(record, sqlite3_column_int(stmt, 1), sqlite3_column_int(stmt, 4), value);
        if (field_callback) field_callback(obj, text(stmt, 3));
        fails |= is_blank(value);
        free(value);
    }
    sqlite3_finalize(stmt);
    return fails;
}

int Edit_LoadEditSet(int index, const char *edit_set, const char *layout)
{
    Metafile *m;
    clear_errors();
    if (!(m = metafile(index)) || !layout_exists(m, layout)) return 1;
    if (!exists(m, "SELECT 1 FROM EE_EditSets WHERE EditSetTag = ?", edit_set, NULL))
        return add_error("No edit set %s in the metafile", edit_set);
    return 0;
}

int Edit_SetEditOptions(int index, const char *edit_set, const char *edit_tag, int suppress, int skip_empty,
    int skip_failed, int no_skips_override)
{
    Metafile *m;
    sqlite3_stmt *stmt;
    clear_errors();
    if (!(m = metafile(index))) return 1;
    if (!exists(m, "SELECT 1 FROM EE_EditSets s JOIN EE_EditSetEditsPivot p ON p.EditSetPKey = s.PKey"
            " JOIN EE_Edits e ON e.PKey = p.EditPKey WHERE s.EditSetTag = ? AND e.EditTag = ?", edit_set, edit_tag))
        return add_error("No edit %s in edit set %s", edit_tag, edit_set);
    stmt = prepare(m, "DELETE FROM temp.Suppressed WHERE EditSetTag = ? AND EditTag = ?", edit_set, edit_tag);
    sqlite3_step(stmt);
    sqlite3_finalize(stmt);
    if (suppress) {
        stmt = prepare(m, "INSERT INTO temp.Suppressed VALUES (?, ?)", edit_set, edit_tag);
        sqlite3_step(stmt);
        sqlite3_finalize(stmt);
    }
    return 0;
}

int Edit_UpdateRecordByTag(int index, const char *layout, const char *record)
{
    Metafile *m;
    clear_errors();
    if (!(m = metafile(index)) || !layout_exists(m, layout)) return 1;
    replace(&m->layout, layout);
    replace(&m->record, record);
    return 0;
}

int Edit_RunEdits(int index, const char *edit_set, const char *layout, const char *record, int options,
    int *edits_run, void *obj, EditResultCb callback)
{
    Metafile *m;
    sqlite3_stmt *stmt;
    *edits_run = 0;
    if (Edit_LoadEditSet(index, edit_set, layout) || Edit_UpdateRecordByTag(index, layout, record)) return 1;
    m = metafile(index);
    stmt = prepare(m, "SELECT e.EditTag, e.EditName, e.Description FROM EE_EditSets s"
        " JOIN EE_EditSetEditsPivot p ON p.EditSetPKey = s.PKey JOIN EE_Edits e ON e.PKey = p.EditPKey"
        " WHERE s.EditSetTag = ? AND e.EditTag NOT IN (SELECT EditTag FROM temp.Suppressed WHERE EditSetTag = ?)"
        " ORDER BY p.PKey", edit_set, edit_set);
    while (stmt && sqlite3_step(stmt) == SQLITE_ROW) {
        (*edits_run)++;
        if (edit_fails(m, text(stmt, 0), layout, record, obj, NULL))
            callback(obj, text(stmt, 0), text(stmt, 1), "", "ERROR", text(stmt, 2));
    }
    sqlite3_finalize(stmt);
    return 0;
}

/* Calls back each field of the edit with its place and value in the record that ran last. */
int Edit_GetEditDetails(int index, const char *edit_tag, void *obj, EditFieldCb callback)
{
    Metafile *m = metafile(index);
    sqlite3_stmt *stmt = m && m->layout ? prepare(m, EDIT_FIELDS, edit_tag, m->layout) : NULL;
    if (!stmt) return 1;
    for (int order = 1; sqlite3_step(stmt) == SQLITE_ROW; order++) {
        int length = sqlite3_column_int(stmt, 4);
        char *value = malloc(length + 1);
        field_value(m->record, sqlite3_column_int(stmt, 1), length, value);
        callback(obj, sqlite3_column_int(stmt, 0), sqlite3_column_int(stmt, 1), sqlite3_column_int(stmt, 2), order,
            text(stmt, 3), text(stmt, 3), length, text(stmt, 5), value);
        free(value);
    }
    sqlite3_finalize(stmt);
    return 0;
}

/* Runs one edit: the fields callback for each of its fields, the results callback when it fails.
 * The edit's logic is not interpreted, so the line and variable callbacks are never called. */
int Edit_DebugEdit(int index, const char *edit_tag, const char *layout, const char *record, void *obj,
    void *debug_callback, void *debug_vars_callback, DebugFieldCb fields_callback, EditResultCb results_callback)
{
    Metafile *m;
    sqlite3_stmt *stmt;
    clear_errors();
    if (!(m = metafile(index)) || !layout_exists(m, layout)) return 1;
    stmt = prepare(m, "SELECT EditTag, EditName, Description FROM EE_Edits WHERE EditTag = ?", edit_tag, NULL);
    if (!stmt || sqlite3_step(stmt) != SQLITE_ROW) {
        sqlite3_finalize(stmt);
        return add_error("No edit %s in the metafile", edit_tag);
    }
    if (edit_fails(m, edit_tag, layout, record, obj, fields_callback))
        results_callback(obj, text(stmt, 0), text(stmt, 1), "", "ERROR", text(stmt, 2));
    sqlite3_finalize(stmt);
    return 0;
}
