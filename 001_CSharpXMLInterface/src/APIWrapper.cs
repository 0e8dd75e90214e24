/*
 * Declares the native XMLPlus library's entry points and the callback it calls, all with the cdecl
 * calling convention. XMLPlus_Initialize fills xmlID through its ref argument, and every later
 * call passes that handle. Writing runs through CreateXmlFile, then Start/End Patient and Tumor
 * pairs holding WriteKeyValuePair calls, then CloseXmlFile. Reading opens a data file with a raw
 * callback pointer and steps through patients and tumors by ordinal. A delegate whose pointer is
 * handed to native code must stay referenced for as long as the engine can call it, or the garbage
 * collector may reclaim it.
 */
using System;
using System.Runtime.InteropServices;

namespace CSharpXMLInterface
{
    /// <summary>
    /// Declarations of the native XML engine's functions and of the callback it makes.
    /// </summary>
    static class APIWrapper
    {
        /// <summary>
        /// The runtime resolves this bare name to the platform's library file, such as XMLPlus.dll
        /// or libXMLPlus.so.
        /// </summary>
        const string Engine = "XMLPlus";

        /// <summary>
        /// Cdecl matches the imports below; the strings arrive through default string marshalling,
        /// because no CharSet is given.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate void CallbackGetData(IntPtr owner, int patient_ordinal, int tumor_ordinal, string naaccrID, int naaccrNum, string value);

        /// <summary>
        /// xmlID is an output filled through ref; the caller's value before the call is not used as
        /// a handle.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_Initialize(ref int xmlID, string sDictionaryFilePath, string sUserDictionaryFilePath);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_Exit(int xmlID);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_CreateXmlFile(int xmlID, string sDataFilePath, string sNAACCRVersion, string sRecordType, string sUserDictionaryUri);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_WriteKeyValuePair(int xmlID, string sNAACCRID, string sValue, int iTrim);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_StartPatient(int xmlID);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_EndPatient(int xmlID);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_StartTumor(int xmlID);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_EndTumor(int xmlID);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_CloseXmlFile(int xmlID);
        /// <summary>
        /// userData and callback are bare IntPtr values, so the caller has to convert a
        /// CallbackGetData delegate to a function pointer itself.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_OpenXmlDataFile(int xmlID, string sDataFilePath, IntPtr userData, IntPtr callback, IntPtr reserved);
        /// <summary>
        /// The end of the data is reported through the noneLeft ref argument, separately from the
        /// int return value.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_ReadNextPatient(int xmlID, ref int noneLeft);
        /// <summary>
        /// The count is returned through ref, and ReadTumor then selects a tumor of the current
        /// patient by its ordinal.
        /// </summary>
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_GetPatientTumorsCount(int xmlID, ref int count);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_ReadTumor(int xmlID, int tumorOrdinal);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_GetItemDataByNaaccrNum(int xmlID, int naaccrNum);
        [DllImport(Engine, CallingConvention = CallingConvention.Cdecl)]
        public static extern int XMLPlus_CloseXmlDataFile(int xmlID);
    }
}
