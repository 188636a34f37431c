/*
 * Settings holder for one binding: source, target and element names, an IValueConverter with its
 * parameter, and relative-source options. The constructor sets RelativeSourceAncestorLevel to 1,
 * and every other property keeps its type's default.
 */
using System;

namespace Dorveren.Common.Helpers
{
    public class  BindingProperties
    {
        public string SourceProperty { get; set; }
        public string  ElementName { get; set; }
        public string TargetProperty { get; set; }
        public System.Windows.Data.IValueConverter Converter { get; set; }
        public object ConverterParameter { get; set; }
        public bool RelativeSourceSelf { get; set; }
        public string RelativeSourceAncestorType { get; set; }
        public int RelativeSourceAncestorLevel { get; set; }

        public BindingProperties()
        {
            RelativeSourceAncestorLevel = 1;
        }
        
    }
}
