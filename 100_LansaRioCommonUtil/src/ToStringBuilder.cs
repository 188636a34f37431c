/*
 * Builds tag-style text for an object: the constructor writes "<FullName>", each AddProperty
 * appends "<name='value'>", and Finish appends "</FullName>" and returns the text. ToString
 * returns the text so far without the closing tag, and each Finish call appends another end tag.
 */
using System;
using System.Text;

namespace LansaRio.Common.Util
{
	public class ToStringBuilder
	{
		private static readonly string CLASS_START = "<{0}>";
		private static readonly string CLASS_END = "</{0}>";
		private static readonly string CLASS_PROPERTY = "<{0}='{1}'>";

		private StringBuilder _builder;
		private Type _type;

		/// <summary>
		/// Calling GetType on a null instance throws NullReferenceException.
		/// </summary>
		public ToStringBuilder(object instance) : this(instance.GetType())
		{
		}

		public ToStringBuilder(System.Type type)
		{
			_builder = new StringBuilder();
			CreateClassStart(type);
			_type = type;
		}

		public void AddProperty(string propertyName, object propertyValue)
		{
			_builder.AppendFormat(CLASS_PROPERTY, propertyName, propertyValue);
		}

		public string Finish()
		{
			_builder.AppendFormat(CLASS_END, _type.FullName);
			return _builder.ToString();
		}

		public override string ToString() 
		{
			return _builder.ToString();
		}

		private void CreateClassStart(Type classType)
		{
			_builder.AppendFormat(CLASS_START, classType.FullName);
		}
	}
}
