using System;
using System.Reflection;
using System.Runtime.Serialization;
using System.Xml;

namespace Torvodex.Reporting.Common.ContractHelpers
{
	/// <summary>
	/// Resolves data-contract types by their full name in one assembly, so that the known types of a
	/// model need not be listed: writes the type's full name and the assembly's name.
	/// </summary>
	public class SharedContractResolver : DataContractResolver
	{
		private readonly Assembly assembly;

		public SharedContractResolver ( Assembly assembly )
		{
			this.assembly = assembly;
		}

		public override bool TryResolveType ( Type type, Type declaredType, DataContractResolver knownTypeResolver, out XmlDictionaryString typeName, out XmlDictionaryString typeNamespace )
		{
			if ( type.Assembly == assembly ) {
				XmlDictionary dictionary = new XmlDictionary ();
				typeName = dictionary.Add ( type.FullName );
				typeNamespace = dictionary.Add ( assembly.GetName ().Name );
				return true;
			}
			return knownTypeResolver.TryResolveType ( type, declaredType, null, out typeName, out typeNamespace );
		}

		public override Type ResolveName ( string typeName, string typeNamespace, Type declaredType, DataContractResolver knownTypeResolver )
		{
			if ( typeNamespace == assembly.GetName ().Name ) {
				Type type = assembly.GetType ( typeName );
				if ( type != null ) return type;
			}
			return knownTypeResolver.ResolveName ( typeName, typeNamespace, declaredType, null );
		}
	}
}
