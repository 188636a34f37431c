using System;
using System.Xml.Serialization;

namespace LansaRio.Common.Util.ExceptionInfo
{
	/// <summary>
	/// Describes one exception of the application: its class and its id
	/// "componentId-index", to which an error reference may add "-auxiliaryCode".
	/// </summary>
	[Serializable]
	public class ExceptionInfo
	{
		public const string UNKNOWN = "unknown";

		private string _index;
		private string _className;
		private string _componentId;
		private string _componentName;

		public ExceptionInfo()
		{
		}

		[XmlAttribute("index")]
		public string Index
		{
			get { return _index; }
			set { _index = value; }
		}

		[XmlAttribute("class")]
		public string ClassName
		{
			get { return _className; }
			set { _className = value; }
		}

		[XmlIgnore]
		public string ComponentId
		{
			get { return _componentId; }
			set { _componentId = value; }
		}

		[XmlIgnore]
		public string ComponentName
		{
			get { return _componentName; }
			set { _componentName = value; }
		}

		/// <summary>
		/// "componentId-index", once the owning component has resolved it.
		/// </summary>
		[XmlIgnore]
		public string ExceptionId
		{
			get
			{
				if (_componentId == UNKNOWN) return UNKNOWN;
				return _componentId == null ? null : _componentId + "-" + _index;
			}
		}

		/// <summary>
		/// The entry given for an id that no component lists.
		/// </summary>
		public static ExceptionInfo CreateUnknown()
		{
			ExceptionInfo info = new ExceptionInfo();
			info.ClassName = UNKNOWN;
			info.ComponentId = UNKNOWN;
			info.ComponentName = UNKNOWN;
			info.Index = UNKNOWN;
			return info;
		}

		/// <summary>The first dash-separated part of an exception id.</summary>
		public static string GetComponentId(string exceptionId)
		{
			return Part(exceptionId, 0);
		}

		/// <summary>The second dash-separated part of an exception id.</summary>
		public static string GetExceptionIndex(string exceptionId)
		{
			return Part(exceptionId, 1);
		}

		/// <summary>The id without a third (auxiliary code) part: "1-7-8002" gives "1-7".</summary>
		public static string GetExceptionIdWithoutAuxiliaryCode(string exceptionId)
		{
			string[] parts = exceptionId.Split('-');
			return parts.Length < 2 ? exceptionId : parts[0] + "-" + parts[1];
		}

		private static string Part(string exceptionId, int index)
		{
			string[] parts = exceptionId.Split('-');
			return index < parts.Length ? parts[index] : null;
		}

		public override string ToString()
		{
			return ExceptionId + " " + ClassName;
		}
	}
}
