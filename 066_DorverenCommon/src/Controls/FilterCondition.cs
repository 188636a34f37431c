/*
 * Holds one filter rule: a field name, a comparison type and the value to compare against, all
 * settable after construction.
 */
using System;

namespace Dorveren.Common.Controls
{
    /*
     * 过滤条件
     */
    public class FilterCondition
    {

        public FilterCondition(string propertyName, FilterType filterType, object filterValue) {
            this.FieldName = propertyName;
            this.Type = filterType;
            this.FilterValue = filterValue;
        }

        public string FieldName { get; set; }// 字段
        public FilterType Type { get; set; }// 操作符
        public object FilterValue { get; set; }// 值
        public override string ToString()
        {
            // Joins the three parts with spaces inside single quotes. Field Age with value 30
            // gives 'Age <type> 30', and a null value leaves a trailing space before the closing
            // quote.
            return "'" + this.FieldName + " "+ this.Type +" " + this.FilterValue + "'";
        }
    }
}
