using System;
using System.Collections.Generic;
using System.Linq;

namespace TaldaDor.Edits
{
    /// <summary>
    /// A column belonging to a database table retrieved from the Edits engine
    /// </summary>
    public class TableColumn
    {
        /// <summary>
        /// The table column name
        /// </summary>
        public string FieldName { get; set; }
        /// <summary>
        /// Column data type
        /// </summary>
        public string DataType { get; set; }
        /// <summary>
        /// Column nullability true or false
        /// </summary>
        public bool Nullable { get; set; }
        /// <summary>
        /// The default database value if one exists
        /// </summary>
        public string Default { get; set; }

    }

    /// <summary>
    /// Helper class
    /// </summary>
    public class TableHelper
    {
        /// <summary>
        /// The table name
        /// </summary>
        public string Name { get; set; }
        /// <summary>
        /// All columns within the database table
        /// </summary>
        public List<TableColumn> Columns { get; set; }

        /// <summary>
        /// Default constructor
        /// </summary>
        public TableHelper()
        {

        }

    }
}
