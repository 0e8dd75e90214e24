namespace TaldaDor.Edits
{
    /// <summary>
    /// An edit of an edit set.
    /// </summary>
    public class Edit
    {
    }
}
