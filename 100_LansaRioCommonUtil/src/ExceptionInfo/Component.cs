using System;
using System.Collections;
using System.Xml.Serialization;

namespace LansaRio.Common.Util.ExceptionInfo
{
	/// <summary>
	/// A component of the application (an id and a name) and the exceptions it defines.
	/// </summary>
	[Serializable]
	public class Component
	{
		private string _id;
		private string _name;
		private ArrayList _exceptions = new ArrayList();

		public Component()
		{
		}

		public Component(string id, string name)
		{
			_id = id;
			_name = name;
		}

		[XmlAttribute("id")]
		public string Id
		{
			get { return _id; }
			set { _id = value; }
		}

		[XmlAttribute("name")]
		public string Name
		{
			get { return _name; }
			set { _name = value; }
		}

		[XmlElement("exception", typeof(ExceptionInfo))]
		public ArrayList Exceptions
		{
			get { return _exceptions; }
			set { _exceptions = value; }
		}

		public void AddException(ExceptionInfo info)
		{
			_exceptions.Add(info);
			Resolve(info);
		}

		/// <summary>
		/// Gives each exception this component's id and name, so its exception id is known.
		/// </summary>
		public void ResolveExceptionIds()
		{
			foreach (ExceptionInfo info in _exceptions)
			{
				Resolve(info);
			}
		}

		private void Resolve(ExceptionInfo info)
		{
			info.ComponentId = _id;
			info.ComponentName = _name;
		}
	}
}
