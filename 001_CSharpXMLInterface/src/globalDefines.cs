/*
 * Holds two enums shared by the XML interface: result codes, of which the interface code itself
 * only tests for SUCCESS, and a set of field numbers that are dropped from the flat-file layout
 * read from the edits engine.
 */
namespace CSharpXMLInterface
{
    /// <summary>
    /// Each value is fixed explicitly, zero for success and 48000 through 48036 for failures, so
    /// reordering members leaves the numbers unchanged but editing a value changes what callers
    /// compare against.
    /// </summary>
    enum ALL_ERRORCODES
    {
        SUCCESS = 0,
        XML_API_FAILED_TO_INITIALIZE = 48000,                    // if we fail to initialize then no point in subsequent calls...
        XML_API_NULL_xmlID = 48001,
        XML_MOD_FAILED_TO_INITIALIZE = 48002,
        cXML_Exit_FAILED_TO_FREE_MEMORY_FOR_OBJECT = 48003,
        cXML_ALL_Variables_Are_Empty = 48004,
        XML_MOD_NULL_xmlID = 48005,                        // passed xmlID doesn't match any of our current objects' xmlIDs...
        XML_MOD_CANT_GET_CURRENT_DIRECTORY = 48006,
        XML_MOD_FAILED_LOADING_BUFFER = 48007,
        XML_MOD_LOAD_ERROR_ON_xmlFile = 48008,
        XML_MOD_CREATE_TUMOR_FAILED = 48009,
        XML_MOD_XML_CREATE_FAILED = 48010,
        XML_MOD_XML_OPEN_FAILED = 48011,
        XML_MOD_CANT_SET_SENTENCE_BUFFER = 48012,
        XML_MOD_XML_WRITE_KEY_VALUE_PAIR_FAILED = 48013,
        ERROR_CALLBACK_FUNCTION_NOT_SET = 48014,
        XML_MOD_XML_READ_FAILED = 48015,
        ERROR_TUMOR_ORDINAL_OUT_OF_RANGE = 48016,
        XML_MOD_XML_GET_STATUS_FAILED = 48017,
        ERROR_CANT_GET_OBJSWITCHES = 48018,
        ERROR_CANT_GET_TUMOR_DATA = 48019,
        XML_MOD_XML_DATA_NOT_FOUND = 48020,
        XML_MOD_FAILED_FREEING_MEMORY = 48021,
        XML_MOD_NULL_STANDARD = 48022,
        ERROR_CLOSING_DATAMOD = 48023,
        ERROR_CLOSING_SCHEMAMOD = 48024,
        XML_MOD_XML_FILE_CLOSE_FAILED = 48025,
        XML_MOD_MaxStandards = 48026,
        XML_MOD_CANT_SET_MaxStandards = 48027,
        cXML_Exit_CANT_FREE_sNaaccrXmlObject = 48028,
        XML_MOD_CANT_REFIND_NODE = 48029,
        XML_MOD_INVALID_XML_NODE = 48030,
        XML_MOD_XML_READ_SKIP_TUMOR = 48031,
        XML_MOD_XML_FILE_READING_FAILED = 48032,
        XML_MOD_XML_FILE_OUT_RANGE = 48033,
        XML_MOD_XML_GET_PATIENT_COUNT_FAILED = 48034,
        XML_MOD_XML_OPEN_CONNECTION_FAILED = 48035,
        XML_MOD_XML_GET_TUMOR_COUNT_FAILED = 48036
    };

    /// <summary>
    /// Each member's value is a field number as it appears in the edits engine's layout;
    /// GetNAACCRDefFromEdits skips any row whose field number equals one of these, so adding a
    /// member here removes that field from the flat output and leaves its columns blank.
    /// </summary>
    enum Fields
    {
        tt351_Reserved = 351,
        tt352_Reserved = 352,
        tt353_Reserved = 353,
        tt354_HospitalAccessionNumber = 354,
        tt419_Reserved = 419,
        tt521_ReportingHospitalIDNPI = 521,
        tt779_OtherDocumentNumber = 779,
        tt3720_Temporarra1_Text = 3720,
        tt1670_RegistrysSocialSecurityNumberSSN = 1670,
        tt1690_RegistryOwnCode = 1690,
        tt1710_UniqueMedicalRecordNumberOwnCode = 1710,
        tt1970_RestrictedAccess = 1970
    }
}
