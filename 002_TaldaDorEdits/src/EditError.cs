using System.Collections.Generic;

namespace TaldaDor.Edits
{
    /// <summary>
    /// An edit that failed on a record, with the fields it checked.
    /// </summary>
    public class EditError
    {
        public string Message { get; set; }
        public string MsgType { get; set; }
        public string EditName { get; set; }
        public List<ErrorField> ErrorFields { get; set; }
    }

    /// <summary>
    /// A field of a failed edit, with its place and value in the record.
    /// </summary>
    public class ErrorField
    {
        public string FieldName { get; set; }
        public int FieldNumber { get; set; }
        public string DisplayName { get; set; }
        public string DataType { get; set; }
        public int StartPos { get; set; }
        public string Value { get; set; }
    }
}
