/*
 * Deep-copies an object graph by writing it with BinaryFormatter into memory and reading it back;
 * every type in the graph must be serializable.
 */
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace Torvodex.Reporting.Common
{
	public class SerializableCloner
	{
        public static object Clone(object o)
		{
			MemoryStream ms = new MemoryStream();
			BinaryFormatter bf = new BinaryFormatter();

			bf.Serialize(ms, o);
			// Rewinds so reading starts at the first written byte.
			ms.Seek(0, SeekOrigin.Begin);
			object copy = bf.Deserialize(ms);

            ms.Dispose();

            return copy;
		}
	}
}
