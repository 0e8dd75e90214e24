/*
 * Converts between fixed-column NAACCR flat records and XML through the APIWrapper calls, in
 * either direction. For XML to flat, Initialize_XMLToFlat loads a column layout from the edits
 * engine and opens the data file with GetData registered as a callback; each ReadNextTumor then
 * moves to a tumor, and ReadNAACCRStringFromXML requests every layout field, letting GetData
 * append values into one padded line. For flat to XML, Initialize_FlatToXML splits the item
 * definitions of an XML dictionary by parent element, and WriteNAACCRStringToXML cuts each flat
 * line by those columns and writes one patient with one tumor. Each direction ends with its own
 * close method, CloseXMLDataFile or CloseXMLFile.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.InteropServices;
using System.Xml;
using System.IO;
using System.Data;
using TaldaDor.Edits;

namespace CSharpXMLInterface
{
    public class XMLInterface
    {
        #region member variables
        /// <summary>
        /// Static, so one engine is shared by every XMLInterface instance; both Initialize methods
        /// call its Initialize again before reading layout data from it.
        /// </summary>
        private static EditsEngine eng = new EditsEngine();
        /// <summary>
        /// Flat layout from the edits engine, keyed by field number; filled on the XML-to-flat path
        /// and read by both ReadNAACCRStringFromXML and GetData.
        /// </summary>
        private Dictionary<int, LayOutDef> m_dicNAACCRFromEdits = new Dictionary<int, LayOutDef>();//<naaccrNum, LayOutDef>
        /// <summary>
        /// Every item from the XML dictionary, whatever its parent element; the three dictionaries
        /// below hold the same LayOutDef objects split by parent.
        /// </summary>
        private Dictionary<string, LayOutDef> m_dicNAACCRFromXML = new Dictionary<string, LayOutDef>();//<naaccrID, LayOutDef>
        private Dictionary<string, LayOutDef> m_dicNAACCRFromXML_NAACCRDef = new Dictionary<string, LayOutDef>();
        private Dictionary<string, LayOutDef> m_dicNAACCRFromXML_Patient = new Dictionary<string, LayOutDef>();
        private Dictionary<string, LayOutDef> m_dicNAACCRFromXML_Tumor = new Dictionary<string, LayOutDef>();
        /// <summary>
        /// Line being built for the current tumor; ReadNextTumor clears it, and GetData and
        /// ReadNAACCRStringFromXML append to it.
        /// </summary>
        private string m_sOutput = "";
        /// <summary>
        /// Handle set by XMLPlus_Initialize and passed to every later APIWrapper call; -1 until an
        /// Initialize method runs.
        /// </summary>
        private int m_iXMLID = -1;
        /// <summary>
        /// Ordinal of the tumor last read within the current patient, counted from 1.
        /// </summary>
        private int m_iTumorCount;
        /// <summary>
        /// Tumor count of the current patient from XMLPlus_GetPatientTumorsCount; zero before the
        /// first read, which sends the first ReadNextTumor call into its next-patient branch.
        /// </summary>
        private int m_iHowMany = 0;
        /// <summary>
        /// Set by GetData so ReadNAACCRStringFromXML can tell whether a requested field produced a
        /// value.
        /// </summary>
        private bool m_bCallbackFlag = false;
        private IntPtr m_Callback = IntPtr.Zero;
        /// <summary>
        /// Kept in a field so the delegate stays reachable while unmanaged code holds the pointer
        /// made from it; a pointer from GetFunctionPointerForDelegate is not valid once its
        /// delegate is collected.
        /// </summary>
        private APIWrapper.CallbackGetData m_MyGetData;
        /// <summary>
        /// Becomes true after the first written record, so NaaccrData-level items are written only
        /// once per instance.
        /// </summary>
        private bool bWriteNAACCRHeader = false;
        #endregion

        #region calls for xml to flat file conversion
        public void Initialize_XMLToFlat(string sDictionaryFilePath, string sDataFilePath)
        {
            // Fixed 500-character buffer passed to eng.Initialize; its contents are not read
            // afterward.
            StringBuilder sbPathBuffer = new StringBuilder(new string(' ', 500));
            string sMetaFile = FindMetaFile();
            int ret = 0;
            eng.Initialize(sMetaFile, ref ret, sbPathBuffer);
            // The layout must be loaded before any read, since GetData looks field numbers up in
            // it.
            GetNAACCRDefFromEdits();
            m_iXMLID = 0;
            ret = APIWrapper.XMLPlus_Initialize(ref m_iXMLID, sDictionaryFilePath, null);
            IntPtr USERDATA = IntPtr.Zero;
            m_MyGetData = new APIWrapper.CallbackGetData(GetData);
            m_Callback = Marshal.GetFunctionPointerForDelegate(m_MyGetData);
            IntPtr ptr = IntPtr.Zero;
            // USERDATA and the last argument are passed as zero pointers; GetData ignores its
            // owner argument.
            ret = APIWrapper.XMLPlus_OpenXmlDataFile(m_iXMLID, sDataFilePath, USERDATA, m_Callback, ptr);
        }

        /// <summary>
        /// Returns m_iHowMany, which ReadNextTumor sets to the tumor count of the patient it has
        /// just moved to, not a count of patients; it is 0 until the first ReadNextTumor.
        /// </summary>
        public int Get_PatientCount()
        {
            return m_iHowMany;
        }
        #endregion

        #region calls for flat file to xml conversion
        public int Initialize_FlatToXML(string sDictionaryFilePath, string sDataFilePath)
        {

            StringBuilder sbPathBuffer = new StringBuilder(new string(' ', 500));
            string sMetaFile = FindMetaFile();
            int ret = 0;
            eng.Initialize(sMetaFile, ref ret, sbPathBuffer);
            // Splits dictionary items by parent element before any write; WriteNAACCRStringToXML
            // depends on these three dictionaries.
            GetNAACCRDefFromXML(sDictionaryFilePath);
            m_iXMLID = 0;
            ret = APIWrapper.XMLPlus_Initialize(ref m_iXMLID, sDictionaryFilePath, null);
            // Version and record type are fixed here as "180" and "A"; the method returns the
            // result of XMLPlus_CreateXmlFile only.
            string sNAACCRVersionNum = "180";
            string sRecTypeFile = "A";
            ret = APIWrapper.XMLPlus_CreateXmlFile(m_iXMLID, sDataFilePath, sNAACCRVersionNum, sRecTypeFile, null); 
            return ret;
        }

        /// <summary>
        /// Each call turns one flat line into one Patient holding one Tumor; the returned code is
        /// SUCCESS or the last failing XMLPlus_WriteKeyValuePair result, while Start and End call
        /// results are not reported.
        /// </summary>
        public int WriteNAACCRStringToXML(string sNAACCRString)
        {
            int ret = (int)ALL_ERRORCODES.SUCCESS;
            int ret1 = 0;
            // Header items under the NaaccrData parent are taken from the first line only and
            // written before the first patient.
            if (!bWriteNAACCRHeader)
            {
                foreach (KeyValuePair<string, LayOutDef> oKVP in m_dicNAACCRFromXML_NAACCRDef)
                {
                    string sNAACCRID = oKVP.Key;
                    LayOutDef loDef = oKVP.Value;
                    // startColumn is 1-based, so an item at column 1 of length 10 takes
                    // Substring(0, 10); the line must reach startColumn - 1 + length characters or
                    // Substring throws ArgumentOutOfRangeException.
                    string sNAACCRValue = sNAACCRString.Substring(loDef.iStartPos - 1, loDef.iLength);
                    ret1 = APIWrapper.XMLPlus_WriteKeyValuePair(m_iXMLID, sNAACCRID, sNAACCRValue, 1);
                    if (ret1 != (int)ALL_ERRORCODES.SUCCESS)
                    {
                        ret = ret1;
                    }
                }

            }
            ret1 = APIWrapper.XMLPlus_StartPatient(m_iXMLID);
            foreach (KeyValuePair<string, LayOutDef> oKVP in m_dicNAACCRFromXML_Patient)
            {
                string sNAACCRID = oKVP.Key;
                LayOutDef loDef = oKVP.Value;
                string sNAACCRValue = sNAACCRString.Substring(loDef.iStartPos - 1, loDef.iLength);
                ret1 = APIWrapper.XMLPlus_WriteKeyValuePair(m_iXMLID, sNAACCRID, sNAACCRValue, 1);
                if (ret1 != (int)ALL_ERRORCODES.SUCCESS)
                {
                    ret = ret1;
                }
            }
            // Any item whose parent is neither NaaccrData nor Patient was filed as a tumor item,
            // so all of those are written here.
            ret1 = APIWrapper.XMLPlus_StartTumor(m_iXMLID);
            foreach (KeyValuePair<string, LayOutDef> oKVP in m_dicNAACCRFromXML_Tumor)
            {
                string sNAACCRID = oKVP.Key;
                LayOutDef loDef = oKVP.Value;
                string sNAACCRValue = sNAACCRString.Substring(loDef.iStartPos - 1, loDef.iLength);
                ret1 = APIWrapper.XMLPlus_WriteKeyValuePair(m_iXMLID, sNAACCRID, sNAACCRValue, 1);
                if (ret1 != (int)ALL_ERRORCODES.SUCCESS)
                {
                    ret = ret1;
                }
            }
            if (!bWriteNAACCRHeader) bWriteNAACCRHeader = true;
            // Tumor closes before patient, the reverse of the Start order.
            ret1 = APIWrapper.XMLPlus_EndTumor(m_iXMLID);
            ret1 = APIWrapper.XMLPlus_EndPatient(m_iXMLID);
            return ret;
        }
        #endregion

        #region Read NAACCR string functions
        /// <summary>
        /// Walks the flat layout in the order entries were added, ascending StartPos, with j as the
        /// next column to fill; with j at 15 and a field at column 20 of length 4, five blanks are
        /// added, the field is requested, and j becomes 24.
        /// </summary>
        public string ReadNAACCRStringFromXML()
        {
            int j = 1;
            foreach (KeyValuePair<int, LayOutDef> oKVP in m_dicNAACCRFromEdits)
            {
                int naaccrNum = oKVP.Key;
                LayOutDef loDef = oKVP.Value;
                if (j != loDef.iStartPos)
                {
                    m_sOutput += "".PadRight(loDef.iStartPos - j);
                }
                j = loDef.iStartPos + loDef.iLength;
                m_bCallbackFlag = false;//before we call our xml read function, let's get the default value
                // The flag check below treats a call to GetData during this request as the item
                // having a value.
                int ret = APIWrapper.XMLPlus_GetItemDataByNaaccrNum(m_iXMLID, naaccrNum);
                // No value came back, so the field is filled with blanks to keep later columns
                // aligned.
                if (!m_bCallbackFlag)
                {
                    m_sOutput += "".PadRight(loDef.iLength);
                }
            }
            // The result still holds what earlier calls appended unless ReadNextTumor ran in
            // between, since only ReadNextTumor clears m_sOutput.
            return m_sOutput;
        }

        
        /// <summary>
        /// Returns true while data remains and false once XMLPlus_ReadNextPatient reports none left
        /// through noneLeft; for a patient with three tumors, the first call takes the else branch
        /// and reads tumor 1, the next two read tumors 2 and 3, and the fourth moves to the next
        /// patient.
        /// </summary>
        public bool ReadNextTumor()
        {
            int ret = 0;
            if (m_iTumorCount < m_iHowMany)
            {
                m_iTumorCount++;
                ret = APIWrapper.XMLPlus_ReadTumor(m_iXMLID, m_iTumorCount);
                m_sOutput = "";
                return true;
            }
            else
            {
                int noneLeft = 0;
                ret = APIWrapper.XMLPlus_ReadNextPatient(m_iXMLID, ref noneLeft);
                ret = APIWrapper.XMLPlus_GetPatientTumorsCount(m_iXMLID, ref m_iHowMany);
                m_iTumorCount = 1;
                ret = APIWrapper.XMLPlus_ReadTumor(m_iXMLID, m_iTumorCount);
                m_sOutput = "";
                if(noneLeft == 0) return true;
                return false;
            }
        }
        #endregion

        #region private helper functions
        /// <summary>
        /// Callback registered in Initialize_XMLToFlat; naaccrNum must be a key in the edits layout
        /// or the indexer throws KeyNotFoundException, and PadRight only pads, so a value longer
        /// than the field's length is appended whole.
        /// </summary>
        private void GetData(IntPtr owner, int patient_ordinal, int tumor_ordinal, string naaccrID, int naaccrNum, string value)
        {
            LayOutDef loDef = m_dicNAACCRFromEdits[naaccrNum];
            m_sOutput += value.PadRight(loDef.iLength);
            m_bCallbackFlag = true;   
        }

        private void GetNAACCRDefFromXML(string sDictionaryPathAndFile)
        {
            XmlDocument xmlDoc = new XmlDocument();
            // A null resolver keeps Load from fetching external resources such as DTDs referenced
            // by the dictionary.
            xmlDoc.XmlResolver = null;
            xmlDoc.Load(sDictionaryPathAndFile);
            XmlNodeList xmlNodeList = xmlDoc.GetElementsByTagName("ItemDef");
            for (int i = 0; i < xmlNodeList.Count; i++)
            {
                XmlNode xmlNodeItemDef = xmlNodeList[i];
                // Each ItemDef needs naaccrId, length, startColumn and parentXmlElement
                // attributes; a missing one makes the indexer return null and .Value throw
                // NullReferenceException.
                string sNAACCRID = xmlNodeItemDef.Attributes["naaccrId"].Value;
                int iLength = Convert.ToInt32(xmlNodeItemDef.Attributes["length"].Value);
                int iStartColumn = Convert.ToInt32(xmlNodeItemDef.Attributes["startColumn"].Value);
                string sParentResult = xmlNodeItemDef.Attributes["parentXmlElement"].Value;
                LayOutDef loDef = new LayOutDef();
                loDef.iLength = iLength;
                loDef.iStartPos = iStartColumn;
                loDef.ParentXMLEelement = sParentResult;
                // Add throws ArgumentException on a repeated naaccrId, so the dictionary file must
                // list each id once.
                if(sParentResult == "NaaccrData") m_dicNAACCRFromXML_NAACCRDef.Add(sNAACCRID, loDef);
                else if(sParentResult == "Patient") m_dicNAACCRFromXML_Patient.Add(sNAACCRID, loDef);
                else m_dicNAACCRFromXML_Tumor.Add(sNAACCRID, loDef);
                m_dicNAACCRFromXML.Add(sNAACCRID, loDef);
                

            }
        }

        private void GetNAACCRDefFromEdits()
        {
            // Reads layout 1, ordered by start position and, at equal start, longer field first.
            string sSQL = "SELECT p.FieldPKey, f.fieldlength, f.fieldnumber, p.StartPos FROM EE_LayoutFieldsPivot p, EE_Fields f WHERE p.FieldPKey = f.PKey AND p.LayoutPKey = 1 ORDER BY p.StartPos, f.FieldLength DESC;";
            DataTable dt = eng.GetCursorData(sSQL);
            foreach (DataRow rw in dt.Rows)
            {
                int nFieldNumber = Convert.ToInt32(rw["Fieldnumber"]);
                int nFieldLength = Convert.ToInt32(rw["Fieldlength"]);
                int nStartPos = Convert.ToInt32(rw["StartPos"]);
                // Fields listed in the Fields enum are left out, so their columns come out as
                // blanks in ReadNAACCRStringFromXML.
                if (nFieldNumber != (int)Fields.tt351_Reserved &&
                    nFieldNumber != (int)Fields.tt352_Reserved &&
                    nFieldNumber != (int)Fields.tt353_Reserved &&
                    nFieldNumber != (int)Fields.tt354_HospitalAccessionNumber &&
                    nFieldNumber != (int)Fields.tt419_Reserved && 
                    nFieldNumber != (int)Fields.tt521_ReportingHospitalIDNPI &&
                    nFieldNumber != (int)Fields.tt779_OtherDocumentNumber &&
                    nFieldNumber != (int)Fields.tt3720_Temporarra1_Text && 
                    nFieldNumber != (int)Fields.tt1670_RegistrysSocialSecurityNumberSSN && 
                    nFieldNumber != (int)Fields.tt1690_RegistryOwnCode &&
                    nFieldNumber != (int)Fields.tt1710_UniqueMedicalRecordNumberOwnCode && 
                    nFieldNumber != (int)Fields.tt1970_RestrictedAccess)
                {
                    LayOutDef loDef = new LayOutDef();
                    loDef.iLength = nFieldLength;
                    loDef.iStartPos = nStartPos;
                    // Add throws ArgumentException on a repeated field number.
                    m_dicNAACCRFromEdits.Add(nFieldNumber, loDef);
                }
            }
        }

        /// <summary>
        /// Searches the SMF folder under the application's startup directory and all subfolders for
        /// .smf files and returns the last one listed, or an empty string if none is found;
        /// Directory.GetFiles throws if the folder is missing.
        /// </summary>
        private string FindMetaFile()
        {
            string[] sFiles = Directory.GetFiles(System.Windows.Forms.Application.StartupPath + @"\SMF", "*.smf", SearchOption.AllDirectories);
            string smfPath = "";
            foreach (string sFile in sFiles)
            {
                smfPath = sFile;
            }
            return smfPath;

        }

        /// <summary>
        /// Closes the data file opened by Initialize_XMLToFlat and then releases the handle; only
        /// the XMLPlus_Exit result is returned.
        /// </summary>
        public int CloseXMLDataFile()
        {
            int ret = APIWrapper.XMLPlus_CloseXmlDataFile(m_iXMLID);
            ret = APIWrapper.XMLPlus_Exit(m_iXMLID);
            return ret;
        }

        /// <summary>
        /// Counterpart for the flat-to-XML path: closes the file created by Initialize_FlatToXML
        /// before XMLPlus_Exit, returning only the Exit result.
        /// </summary>
        public int CloseXMLFile()
        {
            int ret = APIWrapper.XMLPlus_CloseXmlFile(m_iXMLID);
            ret = APIWrapper.XMLPlus_Exit(m_iXMLID);
            return ret;
        }
        #endregion
    }

    /// <summary>
    /// Position of one item in the flat record: iStartPos is a 1-based column and iLength a width
    /// in characters; ParentXMLEelement is set only for items read from the XML dictionary.
    /// </summary>
    public class LayOutDef
    {
        public int iStartPos;
        public int iLength;
        public string ParentXMLEelement;

    }
}
