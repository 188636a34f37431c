/*
 * Column object: an ESObjectData tagged as Column by its constructor, holding a data type and sort
 * order.
 */
namespace Dorveren.Reporting.DataProvider.Bridge
{
    public class ESColumnData:ESObjectData
    {
        public ESObjectData.DataType dataType;
        public ESObjectData.SortingOrder sorting;

        public ESColumnData() : base(ESObjectData.Type.Column) { }
    }
}
