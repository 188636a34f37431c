// Namespaces the web client's files import and from which they use no type: the report dialogs' property
// bags and common configuration of the desktop product, and the web services' object serializers.
namespace Torvodex.Common.Configuration { internal class NamespaceAnchor { } }
namespace Torvodex.onVision.WebServices.ObjectSerializers { internal class NamespaceAnchor { } }
namespace AlnoLix.Xml { internal class NamespaceAnchor { } }
