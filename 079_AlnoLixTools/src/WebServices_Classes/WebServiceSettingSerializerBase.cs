/*
 * An abstract XmlSerializer whose reader and writer factory overrides supply
 * WebServiceSettingSerializer's nested BaseReader and BaseWriter, so derived serializers share
 * them.
 */
namespace AlnoLix.Tools.WebServices_Classes 
{
    using System.Xml.Serialization;

    internal abstract class WebServiceSettingSerializerBase : XmlSerializer
    {
        protected override global::System.Xml.Serialization.XmlSerializationReader CreateReader()
        {
            // Each call builds a new reader instance.
            return new WebServiceSettingSerializer.BaseReader();
        }

        protected override global::System.Xml.Serialization.XmlSerializationWriter CreateWriter()
        {
            return new WebServiceSettingSerializer.BaseWriter();
        }
    }
}
