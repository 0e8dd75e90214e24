namespace TaldaDor.NAACCRLayout
{
    /// <summary>
    /// An item of the NAACCR dictionary.
    /// </summary>
    public class NAACCRDictionaryItem
    {
    }
}
