/*
 * Declares the native EditEngine's entry points and the callback signatures it calls, all with the
 * cdecl calling convention. Edit_Initialize fills MetafileIndex, the engine version and an error
 * text buffer; every later call passes that index. Most reads return data through callbacks rather
 * than return values: the caller passes a function pointer together with a ptr2object pointer, and
 * the engine calls the function once per item. Named SQL cursors are opened, read or stepped,
 * counted and closed by their CursorName string. A delegate handed over as a function pointer must
 * stay referenced for as long as the engine can call it, or the garbage collector may reclaim it.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace TaldaDor.Edits
{
    /// <summary>
    /// Declarations of the native edits engine's functions and of the callbacks it makes.
    /// </summary>
    public static class APIWrapper
    {
        /// <summary>
        /// The runtime resolves this bare name to the platform's library file.
        /// </summary>
        const string Engine = "EditEngine";

        /// <summary>
        /// One call describes one column; is_trigger_field comes as an int flag, and nullability
        /// and default value come as strings.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackTableStructure(IntPtr ptr2object, string table, int column_order, string FieldName, string DataType, string Nullability, int is_trigger_field, string default_value, string check_limit_to_list, string check_between);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackGetTableNames(IntPtr ptr2object, string table);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackReadData(IntPtr ptr2object, string table, int pkey, int colOrder, string FieldName, string DataType, string DataValue);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackPKeys(IntPtr ptr2object, string table, int pkey);
        /// <summary>
        /// Each call carries the details of one edit result as strings: the tag, the name, the
        /// admin code, the error type and the message.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackRunEdits(IntPtr ptr2object, string edit_tag, string edit_name, string admin_code, string error_type, string message);
        /// <summary>
        /// Its arguments hold the same facts as ErrorField: start position, field number, name,
        /// display name, data type and value, plus a length and an order within the field macro.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackDisplayDataRecord(IntPtr ptr2object, int pkey, int start_pos, int field_number, int field_macro_order, string field_name, string display_name, int field_length, string data_type, string value);
        /// <summary>
        /// Three debug callbacks are passed to Edit_DebugEdit, one each for executed lines,
        /// variable values and fields.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackDebugFunction(IntPtr ptr2object, int line_number, int line_executed, string AString);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackDebugVarsFunction(IntPtr ptr2object, int line_number, int iteration, string variable, string var_value, int is_string_var);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackDebugFieldsFunction(IntPtr ptr2Object, string fieldName);

        /// <summary>
        /// ErrBuffer is a StringBuilder, so the engine writes into its buffer; ErrBufferLength has
        /// to fit within the builder's capacity. The version comes back through ref.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_Initialize(ref int MetafileIndex, string FileName, StringBuilder ErrBuffer, int ErrBufferLength, ref int Version);
        /// <summary>
        /// Common reads the messages by asking for this count and then fetching indexes 1 through
        /// the count.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_GetEngineErrorsCount(int MetafileIndex, ref int Count);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_GetEngineErrorByIndex(int MetafileIndex, int ErrorIndex, StringBuilder Message, int MessageLength);
        /// <summary>
        /// CursorName is the key for the cursor in every later Edit_Cursor* call, up to
        /// Edit_CloseCursor.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_OpenCursor(int MetafileIndex, string CursorName, string Sql);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_ReadCursorData(int MetafileIndex, string CursorName, IntPtr ptr2object, IntPtr callback);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_CursorRowCount(int MetafileIndex, string CursorName, ref int RowCount);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_CursorColCount(int MetafileIndex, string CursorName, ref int ColCount);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_CursorNext(int MetafileIndex, string CursorName);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_CloseCursor(int MetafileIndex, string CursorName);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_GetTableNames(int MetafileIndex, IntPtr ptr2object, IntPtr callback);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_GetTableStructure(int MetafileIndex, string TableName, IntPtr ptr2object, IntPtr callback);
        /// <summary>
        /// Condition restricts which primary keys are reported; each key then fits Edit_ReadData's
        /// PKey parameter.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_GetPKeys(int MetafileIndex, string TableName, string Condition, IntPtr ptr2object, IntPtr callback);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_ReadData(int MetafileIndex, string TableName, int PKey, IntPtr ptr2object, IntPtr callback);
        /// <summary>
        /// The edit set tag and the layout tag are loaded as a pair; the example loads that pair
        /// before running it on records.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_LoadEditSet(int MetafileIndex, string EditsetTag, string LayoutTag);
        /// <summary>
        /// The option flags are ints rather than bools, one call per edit inside one edit set.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_SetEditOptions(int MetafileIndex, string EditsetTag, string EditTag, int Suppress, int SkipEmpty, int SkipFailed, int NoSkipsOverride);
        /// <summary>
        /// NumEdits comes back through ref, and the results arrive through the callback while the
        /// call is running.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_RunEdits(int MetafileIndex, string EditsetTag, string LayoutTag, string DataRecord, int EditOptions, ref int NumEdits, IntPtr ptr2object, IntPtr callback);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_GetEditDetails(int MetafileIndex, string EditTag, IntPtr ptr2object, IntPtr callback);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_UpdateRecordByTag(int MetafileIndex, string LayoutTag, string DataRecord);
        /// <summary>
        /// Unlike the other calls, this one takes three debug callbacks plus a separate EditResults
        /// pointer.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int Edit_DebugEdit(int MetafileIndex, string EditTag, string LayoutTag, string DataRecord, IntPtr ptr2object, IntPtr DebugFunction, IntPtr DebugVarsFunction, IntPtr DebugFieldsFunction, IntPtr EditResults);
    }
}
