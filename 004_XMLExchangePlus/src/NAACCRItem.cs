/*
 * Holds one item's definition, its 1-based start column, length and parent element, plus a value
 * set during conversion.
 */
namespace XMLExchangePlus
{
    public class NAACCRItem
    {
        public int ItemNumber { get; set; }
        public string NaaccrId { get; set; }
        public string LongName { get; set; }
        public int ColumnStart { get; set; }
        public int Length { get; set; }
        public string ParentElement { get; set; }
        public string value { get; set; }

    }
}
