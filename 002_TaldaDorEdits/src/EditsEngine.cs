/*
 * Wraps a native edits engine reached through APIWrapper, using a metafile index that Initialize
 * obtains and that every later native call passes back. Metafile tables are read through
 * GetCursorData, which runs the query twice: first to build the DataTable columns through a
 * callback, then to fill one row per cursor position. Native callbacks write into instance fields
 * shared with the calling method, such as currenttable, currentrow, columns, tables, PKeys,
 * EditErrors and ErrorFields, so one instance must not run two of these calls at once. Each public
 * method resets the field it fills before calling native code. RunEditset collects an EditError
 * for each reported failure, and a nested callback adds the fields involved. RunSingleFieldEdit
 * collects errors without field details.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Data;
using TaldaDor.NAACCRLayout;

namespace TaldaDor.Edits
{
    public class EditsEngine
    {
        /// <summary>
        /// Engine handle written by reference in Initialize and passed to every native call; it
        /// stays 0 until Initialize runs.
        /// </summary>
        private int MetafileIndex = 0;
        /// <summary>
        /// Filled by TableStructureHandler while GetTableStructure's native call runs.
        /// </summary>
        List<TableColumn> columns = new List<TableColumn>();
        /// <summary>
        /// Holds the name and column list of the most recent GetTableStructure call.
        /// </summary>
        TableHelper structure = new TableHelper();
        /// <summary>
        /// Filled by TableNameHandler during GetTableNames.
        /// </summary>
        List<string> tables = new List<string>();
        /// <summary>
        /// Filled by PKeysHandler during GetTableData, one entry per key the engine reports.
        /// </summary>
        private List<int> PKeys = new List<int>();
        /// <summary>
        /// Target table for ReadDataHandler; replaced at the start of GetCursorData and
        /// GetTableData.
        /// </summary>
        private DataTable currenttable;
        /// <summary>
        /// Switches ReadDataHandler's mode: null means add columns, non-null means write values
        /// into this row.
        /// </summary>
        private DataRow currentrow;
        /// <summary>
        /// Most recent error built by MyEditResults.
        /// </summary>
        EditError currentError = null;
        /// <summary>
        /// Result list for RunEditset and RunSingleFieldEdit; null until one of them runs.
        /// </summary>
        List<EditError> EditErrors = null;
        /// <summary>
        /// Replaced for each error in RunEditsHandler so that GetDetailsHandler adds fields to that
        /// error only.
        /// </summary>
        List<ErrorField> ErrorFields = null;

        public Dictionary<int,NAACCRDictionaryItem> NAACCRDictionary {get; set;}
        public List<Editset> Editsets {get; set;}
        public Editset CurrentEditset {get; set;}

        /// <summary>
        /// Initializes an instance of EDITS. 
        /// </summary>
        /// <param name="FileName">The metafile to open.</param>
        public int Initialize(string FileName, ref int Version,StringBuilder ErrBuffer)
        {

            // The engine sets MetafileIndex and Version by reference and may write message text
            // into ErrBuffer.
            int success = APIWrapper.Edit_Initialize(ref MetafileIndex, FileName, ErrBuffer, 500, ref Version);
            // An index of -1 throws the buffer text, but only when the buffer holds text; with an
            // empty buffer, control falls through to the return-code check.
            if (MetafileIndex == -1)
                if (ErrBuffer.ToString() != "")
                    throw new Exception(ErrBuffer.ToString());

            // Any nonzero return code is a failure, and its message is read from the engine's
            // error list for this index.
            if (success != 0)
            {
                string errstr = Common.GetEngineErrors(MetafileIndex);
                throw new Exception(errstr);
            }
            // Only 0 reaches this line, because every other code throws above.
            return success;

        }

        public void Initialize(string FileName)
        {

            int version = 0;
            // The buffer starts as 1000 spaces; this overload never reads it, so failures show
            // only through the return code.
            StringBuilder sberr = new StringBuilder(new string(' ', 1000));
            int success = APIWrapper.Edit_Initialize(ref MetafileIndex, FileName, sberr, 500, ref version);

            if (success != 0)
            {
                string errstr = Common.GetEngineErrors(MetafileIndex);
                throw new Exception(errstr);
            }

        }

        /// <summary>
        /// Doubles single quotes so the value can sit inside a quoted SQL literal, e.g. O'Neil
        /// becomes O''Neil. Null returns null, and concatenation turns it into an empty literal.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        public List<string> GetEditTagsByFieldName(string FieldName)
        {

            // Each pivot row links one edit to one field, so the list holds one tag per link for
            // the named field; an unmatched name gives an empty list.
            string sql = @"select editname, edittag, fieldpkey, fieldname, fieldnumber from EE_EditFieldsPivot A 
                        join EE_Edits B on a.EditPKey = b.pkey join ee_fields c on a.fieldpkey = c.pkey
                        where fieldname = '" + EscapeSql(FieldName) + "'";

            DataTable table = GetCursorData(sql);

            List<string> ret = new List<string>();
            foreach (DataRow item in table.Rows)
            {
                ret.Add(item["edittag"].ToString());
            }
            return ret;
        }

        public List<string> GetEditTagsByFieldNumber(int FieldNumber)
        {

            // The field number is an int, so it is joined into the SQL without quoting or
            // escaping.
            string sql = @"select editname, edittag, fieldpkey, fieldname, fieldnumber from EE_EditFieldsPivot A 
                        join EE_Edits B on a.EditPKey = b.pkey join ee_fields c on a.fieldpkey = c.pkey
                        where fieldnumber = " + FieldNumber;

            DataTable table = GetCursorData(sql);

            List<string> ret = new List<string>();
            foreach (DataRow item in table.Rows)
            {
                ret.Add(item["edittag"].ToString());
            }
            return ret;
        }

        /// <summary>
        /// Reports failure as a returned message instead of an exception; an empty string means
        /// every step succeeded.
        /// </summary>
        public string SuppressEditsByFieldNumber(int FieldNumber, string EditsetTag, string LayoutTag)
        {
            try
            {
                // Loads the editset with the given layout before any edit options are set on it.
                LoadEditset(EditsetTag, LayoutTag);
                List<string> edtags = GetEditTagsByFieldNumber(FieldNumber);

                foreach (var item in edtags)
                {
                    // Sets Suppress to 1 and both skip flags to 0 for each tag. If one call
                    // throws, the loop stops: tags handled earlier stay suppressed, and the caught
                    // message is returned.
                    SetEditOptions(EditsetTag, item, 1, 0, 0);
                }
            }
            catch (Exception e)
            {
                return e.Message;
            }
            return "";
        }

        public List<string> GetRecordLayouts()
        {
            List<string> ret = new List<string>();

            // Returns one layout name per row of ee_layouts, in the order the cursor returns them.
            DataTable layouts = GetCursorData("select layoutname from ee_layouts");

            foreach (DataRow row in layouts.Rows)
            {
                ret.Add(row["layoutname"].ToString());
            }

            return ret;
        }

        /// <summary>
        /// Get a list of names for all editsets in a registry
        /// </summary>
        /// <returns>Returns a list of editset names</returns>
        public List<string> GetEditsets()
        {
            List<string> ret = new List<string>();

            DataTable layouts = GetCursorData("select editsetname from ee_editsets");

            foreach (DataRow row in layouts.Rows)
            {
                ret.Add(row["editsetname"].ToString());
            }

            return ret;
        }

        /// <summary>
        /// Get all edits for a given editset tag
        /// </summary>
        /// <param name="EditsetTag">the edit set tag to get edits for</param>
        /// <returns>A list of edit names for the provided editset</returns>
        public List<string> GetEdits(string EditsetTag)
        {
            List<string> ret = new List<string>();

            // Joins edits to editsets through the pivot table, so only edits linked to the given
            // tag are returned.
            DataTable layouts = GetCursorData("select editname from ee_edits a join ee_editseteditspivot b on a.pkey = b.editpkey join ee_editsets c on c.pkey = b.editsetpkey where editsettag = '" + EscapeSql(EditsetTag) + "'");

            foreach (DataRow row in layouts.Rows)
            {
                ret.Add(row["editname"].ToString());
            }

            return ret;
        }

        public void LoadEditset(string EditsetTag, string LayoutTag)
        {

            APIWrapper.Edit_LoadEditSet(MetafileIndex, EditsetTag, LayoutTag );

        }

        public List<TableColumn> GetTableStructure(string TableName)
        {
            structure.Name = TableName;
            // TableStructureHandler runs once per column while the native call below is active.
            APIWrapper.CallbackTableStructure cb = new APIWrapper.CallbackTableStructure(this.TableStructureHandler);
            // Reset before the call so columns from an earlier table are not carried over.
            columns = new List<TableColumn>();
            IntPtr ptr = Marshal.GetFunctionPointerForDelegate(cb);
            APIWrapper.Edit_GetTableStructure(MetafileIndex, TableName, System.IntPtr.Zero, ptr);
            // Keeps the delegate reachable until the native call has returned, so the function
            // pointer stays valid while the engine uses it.
            GC.KeepAlive(cb);
            // Stores the new list on structure and returns the same list object.
            return structure.Columns = columns;

        }

        public List<string> GetTableNames()
        {
            // A fresh list, so names from an earlier call are not repeated.
            tables = new List<string>();
            APIWrapper.CallbackGetTableNames cb = new APIWrapper.CallbackGetTableNames(this.TableNameHandler);
            IntPtr ptr = Marshal.GetFunctionPointerForDelegate(cb);
            APIWrapper.Edit_GetTableNames(MetafileIndex, IntPtr.Zero, ptr);
            GC.KeepAlive(cb);
            return tables;

        }


        public DataTable GetCursorData(string sql)
        {
            APIWrapper.CallbackReadData cb = new APIWrapper.CallbackReadData(this.ReadDataHandler);
            int SuccessFlag = 0;
            string errstr = "";

            IntPtr ptr = Marshal.GetFunctionPointerForDelegate(cb);
            // A new table with a null row puts ReadDataHandler into column-building mode for the
            // first pass.
            currenttable = new DataTable();
            currentrow = null;

            // The first cursor is opened only to discover column names; a nonzero code throws
            // before any reading.
            SuccessFlag = APIWrapper.Edit_OpenCursor(MetafileIndex, "nullcursor", sql);

            if (SuccessFlag != 0)
            {
                errstr = Common.GetEngineErrors(MetafileIndex);
                throw new Exception(errstr);
            }

            // this step simply builds the columns for the table
            APIWrapper.Edit_ReadCursorData(MetafileIndex, "nullcursor", IntPtr.Zero, ptr);
            // and here we close out the cursor
            APIWrapper.Edit_CloseCursor(MetafileIndex, "nullcursor");

            // now open the cursor for real
            APIWrapper.Edit_OpenCursor(MetafileIndex, "mycursor", sql);

            // count the rows and columns
            int RowCount = 0;
            // The row count sets how many times the loop below reads, so each cursor position is
            // read once.
            APIWrapper.Edit_CursorRowCount(MetafileIndex, "mycursor", ref RowCount);
            int ColCount = 0;
            APIWrapper.Edit_CursorColCount(MetafileIndex, "mycursor", ref ColCount);

            // loop through the rows and add it to the table
            for (int i = 0; i < RowCount; i++)
            {
                // A non-null currentrow switches ReadDataHandler to writing values by field name
                // into the columns made in the first pass. For example, two rows with fields a and
                // b give columns a and b, then two rows filled from the second cursor.
                currentrow = currenttable.NewRow();
                APIWrapper.Edit_ReadCursorData(MetafileIndex, "mycursor", IntPtr.Zero, ptr);
                currenttable.Rows.Add(currentrow);
                APIWrapper.Edit_CursorNext(MetafileIndex, "mycursor");
            }

            // The returned table is the object held in currenttable, and the next call that fills
            // it replaces that field.
            APIWrapper.Edit_CloseCursor(MetafileIndex, "mycursor");
            GC.KeepAlive(cb);

            return currenttable;
        }

        public DataTable GetTableData(string TableName)
        {
            // Keys are collected first, because each key drives one Edit_ReadData call below.
            PKeys = new List<int>();
            // Columns here come from GetTableStructure and not from the handler, so currentrow is
            // set for every read.
            currenttable = new DataTable();
            APIWrapper.CallbackPKeys cb = new APIWrapper.CallbackPKeys(this.PKeysHandler);
            IntPtr ptr = Marshal.GetFunctionPointerForDelegate(cb);
            APIWrapper.Edit_GetPKeys(MetafileIndex, TableName, "", System.IntPtr.Zero, ptr);
            APIWrapper.CallbackReadData cb2 = new APIWrapper.CallbackReadData(this.ReadDataHandler);
            ptr = Marshal.GetFunctionPointerForDelegate(cb2);
            // This local list shadows the structure field; GetTableStructure also replaces the
            // columns field.
            List<TableColumn> structure = GetTableStructure(TableName);
            foreach (TableColumn item in structure)
            {
                currenttable.Columns.Add(item.FieldName);
            }
            foreach (int AKey in PKeys)
            {
                currentrow = currenttable.NewRow();
                // The engine calls ReadDataHandler once per field of this key's record, and each
                // call fills currentrow.
                APIWrapper.Edit_ReadData(MetafileIndex, TableName, AKey, System.IntPtr.Zero, ptr);
                currenttable.Rows.Add(currentrow);

            }
            // Both delegates are kept alive until all native calls that use their pointers have
            // finished.
            GC.KeepAlive(cb);
            GC.KeepAlive(cb2);
            return currenttable;

        }

        public string GetEditNameByTag(string TagName)
        {
            // This lookup and the five like it return the first column of the first matching row,
            // or an empty string when nothing matches.
            DataTable tab = GetCursorData("select editname from ee_edits where edittag = '" + EscapeSql(TagName) + "'");
            if (tab.Rows.Count > 0)
                return tab.Rows[0][0].ToString();
            else
                return "";
        }

        public string GetLayoutNameByTag(string TagName)
        {
            DataTable tab = GetCursorData("select layoutname from ee_layouts where layouttag = '" + EscapeSql(TagName) + "'");
            if (tab.Rows.Count > 0)
                return tab.Rows[0][0].ToString();
            else
                return "";
        }

        public string GetEditsetNameByTag(string TagName)
        {
            DataTable tab = GetCursorData("select editsetname from ee_editsets where editsettag = '" + EscapeSql(TagName) + "'");
            if(tab.Rows.Count > 0)
                return tab.Rows[0][0].ToString();
            else
                return "";
        }

        public string GetEditTagByName(string Name)
        {
            DataTable tab = GetCursorData("select edittag from ee_edits where editname = '" + EscapeSql(Name) + "'");
            if (tab.Rows.Count > 0)
                return tab.Rows[0][0].ToString();
            else
                return "";
        }

        public string GetLayoutTagByName(string Name)
        {
            DataTable tab = GetCursorData("select layouttag from ee_layouts where layoutname = '" + EscapeSql(Name) + "'");
            if (tab.Rows.Count > 0)
                return tab.Rows[0][0].ToString();
            else
                return "";
        }

        public string GetEditsetTagByName(string Name)
        {
            DataTable tab = GetCursorData("select editsettag from ee_editsets where editsetname = '" + EscapeSql(Name) + "'");
            if (tab.Rows.Count > 0)
                return tab.Rows[0][0].ToString();
            else
                return "";
        }

        public string GetEditDescriptionByName(string Name)
        {
            DataTable tab = GetCursorData("select description from ee_edits where editname = '" + EscapeSql(Name) + "'");
            if (tab.Rows.Count > 0)
                return tab.Rows[0][0].ToString();
            else
                return "";
        }

        void PKeysHandler(IntPtr ptr2object, string table, int pkey)
        {
            // Appends each key in the order the engine reports it.
            PKeys.Add(pkey);
        }

        void TableStructureHandler(IntPtr ptr2object, string table, int column_order, string FieldName, string DataType, string Nullability, int is_trigger_field, string default_value, string check_limit_to_list, string check_between)
        {
            TableColumn col = new TableColumn();
            col.FieldName = FieldName;
            col.DataType = DataType;
            // Nullable is true only for the exact text NULLABLE; any other value gives false.
            col.Nullable = Nullability == "NULLABLE";
            col.Default = default_value;
            columns.Add(col);
        }

        void ReadDataHandler(IntPtr ptr2object, string table, int pkey, int colOrder, string FieldName, string DataType, string DataValue)
        {
            // In the column pass each field name becomes a column; in the value pass the value is
            // stored under its field name.
            if (currentrow == null)
                currenttable.Columns.Add(FieldName); //just build the columns and don't actually return the records
            else
                currentrow[FieldName] = DataValue;
        }

        void TableNameHandler(IntPtr ptr2object, string table)
        {
            tables.Add(table);
        }

        
        
        public void SetEditOptions(string EditsetTag, string EditTag, int Suppress, int SkipEmpty, int SkipFailed, int NoSkipsOverride = 0)
        {
            // The flags are passed as ints, and NoSkipsOverride is 0 unless given; any nonzero
            // return throws with the engine's error text.
            int success = APIWrapper.Edit_SetEditOptions(MetafileIndex, EditsetTag, EditTag, Suppress, SkipEmpty, SkipFailed, NoSkipsOverride);

            if (success != 0)
            {
                throw new Exception(Common.GetEngineErrors(MetafileIndex));
            }
        }


        /// <summary>
        /// Run edits in a given editset for a provided data record
        /// </summary>
        /// <param name="EditsetTag">The edit set to use when running edits</param>
        /// <param name="LayoutTag">The layout the provided data record belongs to</param>
        /// <param name="DataRecord">The fixed column data record to check</param>
        /// <param name="editoptions">Editing options</param>
        /// <returns>The edit errors found in the record</returns>
        public List<EditError> RunEditset(string EditsetTag, string LayoutTag, string DataRecord, int editoptions)
        {
            // A fresh list per run, so errors from earlier runs are not returned.
            EditErrors = new List<EditError>();
            int NumEdits = 0;
            //Setup delegates
            APIWrapper.CallbackRunEdits cb = new APIWrapper.CallbackRunEdits(this.RunEditsHandler);
            IntPtr ptr = Marshal.GetFunctionPointerForDelegate(cb);
            // Gives the engine a handle to this instance, which it hands back to callbacks as
            // ptr2object.
            GCHandle ObjPointer = GCHandle.Alloc(this);
            IntPtr ptr2Object = GCHandle.ToIntPtr(ObjPointer);


            int success = APIWrapper.Edit_RunEdits(MetafileIndex, EditsetTag, LayoutTag, DataRecord, editoptions, ref NumEdits, ptr2Object, ptr);
            // The handle is freed before the success check, so it is released on failure as well.
            ObjPointer.Free();
            if (success != 0)
            {
                throw new Exception(Common.GetEngineErrors(MetafileIndex));
            }
            GC.KeepAlive(cb);

            return EditErrors;

        }

        /// <summary>
        /// Called once for each error reported during Edit_RunEdits; it builds the EditError and
        /// gathers its fields.
        /// </summary>
        void RunEditsHandler(IntPtr ptr2object, string edit_tag, string edit_name, string admin_code, string error_type, string message)
        {
            APIWrapper.CallbackDisplayDataRecord cb = new APIWrapper.CallbackDisplayDataRecord(this.GetDetailsHandler);
            IntPtr ptr = Marshal.GetFunctionPointerForDelegate(cb);

            EditError err = new EditError();
            //if the handler is called, there is a new error, so we don't need to check for one
            err.Message = message;
            err.MsgType = error_type;
            err.EditName = edit_name;
            // A new list per error; GetDetailsHandler appends to it, and the error keeps this
            // list.
            ErrorFields = new List<ErrorField>();
            // Passes on the object handle received from the engine, and GetDetailsHandler is
            // called once for each field of the edit.
            APIWrapper.Edit_GetEditDetails(MetafileIndex, edit_tag, ptr2object, ptr);
            err.ErrorFields = ErrorFields;
            EditErrors.Add(err);
            GC.KeepAlive(cb);

        }

        /// <summary>
        /// Copies name, number, display name, type, start position and value; pkey, field_length
        /// and field_macro_order are not kept.
        /// </summary>
        void GetDetailsHandler(IntPtr ptr2object, int pkey, int start_pos, int field_number, int field_macro_order, string field_name, string display_name, int field_length, string data_type, string value)
        {
            ErrorField field = new ErrorField();
            field.FieldName = field_name;
            field.FieldNumber = field_number;
            field.DisplayName = display_name;
            field.DataType = data_type;
            field.StartPos = start_pos;
            field.Value = value;
            ErrorFields.Add(field);
        }

        public List<EditError> RunSingleFieldEdit(string editset_tag, string layout_tag, string data, string field_name)
        {
            GCHandle ObjPointer = GCHandle.Alloc(this);
            IntPtr ptr2Object = GCHandle.ToIntPtr(ObjPointer);

            APIWrapper.CallbackDebugFunction DebugFunction = new APIWrapper.CallbackDebugFunction(MyDebugLogic);
            APIWrapper.CallbackDebugVarsFunction DebugVarsFunction = new APIWrapper.CallbackDebugVarsFunction(MyDebugVariables);
            APIWrapper.CallbackDebugFieldsFunction DebugFieldsFunction = new APIWrapper.CallbackDebugFieldsFunction(MyDebugFields);
            APIWrapper.CallbackRunEdits cb = new APIWrapper.CallbackRunEdits(this.MyEditResults);


            IntPtr ptr2DebugFunction = Marshal.GetFunctionPointerForDelegate(DebugFunction);
            IntPtr ptr2DebugVarsFunction = Marshal.GetFunctionPointerForDelegate(DebugVarsFunction);
            IntPtr ptr2DebugFieldsFunction = Marshal.GetFunctionPointerForDelegate(DebugFieldsFunction);
            IntPtr ptr2EditResults = Marshal.GetFunctionPointerForDelegate(cb);

            EditErrors = new List<EditError>();

            // The field number stays 0 unless exactly one field row matches the name.
            DataTable fieldTable = GetCursorData("select fieldnumber from ee_fields where fieldname = '" + EscapeSql(field_name) + "'");
            int ifieldnum = 0;
            if (fieldTable.Rows.Count == 1)
                ifieldnum = int.Parse(fieldTable.Rows[0][0].ToString());

            // Selects single-field edits in the editset that check this field; edittag stays empty
            // unless exactly one edit matches.
            string sql = @"SELECT b.EditTag 
            FROM EE_EditFieldsPivot a, EE_Edits b, EE_Fields c, 
            EE_EditSetEditsPivot d, EE_EditSets e
            WHERE a.EditPKey = b.PKey
            AND a.FieldPKey = c.PKey
            AND a.EditPKey = d.EditPKey
            AND d.EditSetPKey = e.PKey 
            AND b.IsMultiField = 0
            AND c.FieldNumber = " + ifieldnum + " AND e.EditSetTag = '" + EscapeSql(editset_tag) + "'";

            fieldTable = GetCursorData(sql);
            string edittag = "";
            if (fieldTable.Rows.Count == 1)
                edittag = fieldTable.Rows[0][0].ToString();
            

            // The record is loaded by layout tag before the debug run, and the two return codes
            // are ORed, so a nonzero code from either, e.g. 0 | 2 = 2, leads to the error check.
            int succ = APIWrapper.Edit_UpdateRecordByTag(MetafileIndex, layout_tag, data);
            succ |= APIWrapper.Edit_DebugEdit(MetafileIndex, edittag, layout_tag, data, ptr2Object, ptr2DebugFunction,ptr2DebugVarsFunction, ptr2DebugFieldsFunction, ptr2EditResults);
            // Freed before the result check, so the handle is released even when an exception
            // follows.
            ObjPointer.Free();

            string errs = "";

            if (succ != 0)
            {
                errs = Common.GetEngineErrors(MetafileIndex);
                // A nonzero code throws only when the engine reports error text; otherwise the
                // collected errors are returned.
                if (errs != "")
                    throw new Exception("Error running RunSingleFieldEdit: " + errs);
            }
            GC.KeepAlive(DebugFunction);
            GC.KeepAlive(DebugVarsFunction);
            GC.KeepAlive(DebugFieldsFunction);
            GC.KeepAlive(cb);

            return EditErrors;
        }

        #region delegates/handlers

        void MyDebugLogic(IntPtr ptr2object,  int line_number,  int line_executed, [In, MarshalAs(UnmanagedType.LPStr)] string AString)
        {
            // Writes only the line number to the console; the executed flag and the text are not
            // used.
            Console.WriteLine(line_number);
        }

        void MyDebugVariables(IntPtr ptr2object,  int line_number,  int iteration, [In, MarshalAs(UnmanagedType.LPStr)] string variable, [In, MarshalAs(UnmanagedType.LPStr)] string var_value,  int is_string_var)
        {
            // Writes only the line number; the variable name and value are not recorded.
            Console.WriteLine(line_number);
        }

        void MyEditResults(IntPtr ptr2object, [In, MarshalAs(UnmanagedType.LPStr)] string edit_tag, [In, MarshalAs(UnmanagedType.LPStr)] string edit_name, [In, MarshalAs(UnmanagedType.LPStr)] string admin_code, [In, MarshalAs(UnmanagedType.LPStr)] string error_type, [In, MarshalAs(UnmanagedType.LPStr)] string message)
        {
            // Errors from the single-field run are added with ErrorFields set to null, unlike
            // RunEditset, which attaches field details.
            currentError = new EditError();
            currentError.Message = message;
            currentError.MsgType = error_type;
            currentError.EditName = edit_name;
            currentError.ErrorFields = null;
            EditErrors.Add(currentError);
        }

        void MyDebugFields(IntPtr ptr2Object, [In, MarshalAs(UnmanagedType.LPStr)] string fieldName)
        {

            // Writes the field name to the console; the ErrorField created here is not added to
            // any list.
            ErrorField field = new ErrorField();
            field.FieldName = fieldName;
            Console.WriteLine(fieldName);
        }

        #endregion



    }
}
