using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tree
{
	/// <summary>OLAP client driver of an Analysis Services data source.</summary>
	public enum OlapDriver
	{
		ODBO
	}

	/// <summary>
	/// Base of the driver specific properties of a project data source, kept as XML.
	/// </summary>
	public abstract class ProjectDataSourceDriverSpecificPropertiesBase
	{
		/// <summary>Command time-out in seconds.</summary>
		public int CommandTimeOut { get; set; }

		protected abstract bool Deserialize(XmlLoader loader);

		protected abstract void Serialize(XmlBuilder builder);
	}
}
