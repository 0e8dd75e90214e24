using System.Collections.Generic;

namespace TaldaDor.Edits
{
    /// <summary>
    /// This class represents an edit set and the edits it contains.
    /// </summary>
    public class Editset
    {
        /// <summary>
        /// The Edit set name
        /// </summary>
        public string Name { get; set; }
        /// <summary>
        /// The edit set tag
        /// </summary>
        public string Tag { get; set; }
        /// <summary>
        /// The condition for skipping this edit set, also known as the "Edit Set Condition"
        /// </summary>
        public string SkipCondition { get; set; }
        /// <summary>
        /// The option used for what to do in the event this edit set's skip condition is met.
        /// </summary>
        public int ExecuteOption { get; set; }
        /// <summary>
        /// Edits in the set that have exceptions
        /// </summary>
        public List<Edit> EditsetExceptions { get; set; }

        /// <summary>
        /// A dictionary containing all edits in the set, keyed by Edit Tag
        /// </summary>
        public Dictionary<string,Edit> Edits { get; set; }
        /// <summary>
        /// The number of edits in the editset
        /// </summary>
        public int NumEdits { get; set; }

        /// <summary>
        /// Default constructor
        /// </summary>
        public Editset()
        {

        }
    }

    /// <summary>
    /// This is a lookup for evaluation in the event of exceptions to an editset
    /// </summary>
    public class EditsetException
    {

        /// <summary>
        /// The edit name
        /// </summary>
        public string EditName { get; set; }
        /// <summary>
        /// Condition statement for suppress edit
        /// </summary>
        public string SuppressCondition { get; set; }
        /// <summary>
        /// Edit option
        /// </summary>
        public int EditOption { get; set; }
        /// <summary>
        /// Skip empty field
        /// </summary>
        public int SkipEmpty { get; set; }
        /// <summary>
        /// Skip failed field
        /// </summary>
        public int SkipFail { get; set; }
        /// <summary>
        /// Suppress the edit
        /// </summary>
        public int Suppress { get; set; }
        /// <summary>
        /// No skip option
        /// </summary>
        public int NoSkip { get; set; }
        /// <summary>
        /// Suppress warning
        /// </summary>
        public int SuppressWarn { get; set; }
    }

    /// <summary>
    /// Class used for holding user preferences for the edits editset that should be loaded
    /// </summary>
    public class EditsetPreference
    {
        /// <summary>
        /// The configuration in which to save the preferences. The user would look for their connection i.e. the configuration_name = '{User login}-{Hospital Mode}-{Layout}'
        /// </summary>
        public string ConfigurationName { get; set; }
        /// <summary>
        /// The configurations unique key. This is used for updating preferences. May be ignored for new configurations
        /// </summary>
        public int ConfigID { get; set; }
        /// <summary>
        /// Option for whether this editset should skip the failed field
        /// </summary>
        public bool SkipFail { get; set; }
        /// <summary>
        /// Option for whether this editset should skip empty fields
        /// </summary>
        public bool SkipEmpty { get; set; }
        /// <summary>
        /// Option for whether this editset should suppress warning edits
        /// </summary>
        public bool SuppressWarning { get; set; }
        /// <summary>
        /// Option for whether this editset treats warning edits as error edits
        /// </summary>
        public bool WarningAsError { get; set; }
        /// <summary>
        /// Conditional to determine when to apply this edit set
        /// </summary>
        public string SkipCondition { get; set; }
        /// <summary>
        /// The Editset name.
        /// </summary>
        public string EditsetName { get; set; }

        public List<Edit> Exceptions { get; set; }



    }
}
