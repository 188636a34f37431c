using System;
using System.Reflection;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Maps the values of an enum to the Guids of the repository objects they stand for (their
	/// EnumMetaIdentification attribute).
	/// </summary>
	internal static class EnumMeta
	{
		/// <summary>The Guid of an enum value; Guid.Empty when the value carries none.</summary>
		internal static Guid Id(Enum value)
		{
			FieldInfo fi = value.GetType().GetField(value.ToString(), BindingFlags.Static | BindingFlags.Public);
			if (fi != null)
			{
				foreach (object att in fi.GetCustomAttributes(false))
				{
					if (att.GetType() == typeof(EnumMetaIdentificationAttribute))
						return new Guid(((EnumMetaIdentificationAttribute)att).ID);
				}
			}
			return Guid.Empty;
		}

		/// <summary>The enum value whose Guid is <paramref name="id"/>, else <paramref name="unknown"/>.</summary>
		internal static T Value<T>(Guid id, T unknown)
		{
			foreach (FieldInfo fi in typeof(T).GetFields(BindingFlags.Static | BindingFlags.Public))
			{
				foreach (object att in fi.GetCustomAttributes(false))
				{
					if (att.GetType() == typeof(EnumMetaIdentificationAttribute)
						&& new Guid(((EnumMetaIdentificationAttribute)att).ID) == id)
						return (T)fi.GetValue(null);
				}
			}
			return unknown;
		}
	}

	public static class ExtenderEReportingType
	{
		public static Guid Id(EReportingType value) { return EnumMeta.Id(value); }
	}

	public static class ExtenderEReportingFolderType
	{
		public static Guid Id(EReportingFolderType value) { return EnumMeta.Id(value); }
	}

	public static class ExtenderEReportingBookFolderType
	{
		public static Guid Id(EReportingBookFolderType value) { return EnumMeta.Id(value); }
	}

	public static class ExtenderEProjectSharedStringType
	{
		public static Guid Id(EProjectSharedStringType value) { return EnumMeta.Id(value); }
	}
}
