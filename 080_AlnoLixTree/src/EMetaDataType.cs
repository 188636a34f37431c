/*
 * Value types for metadata, Datetime through String, each tagged with a fixed identification
 * string. Unknown is the zero default.
 */
using System;

namespace AlnoLix.Tree
{
	public enum EMetaDataType
	{
		[EnumMetaIdentification("3BBA6540-1FCD-41A6-B10E-FDD956F7753F")]
		Unknown ,
		[EnumMetaIdentification("A992250B-C51C-4A83-8461-6FFE8A478292")]
		Datetime ,
		[EnumMetaIdentification("C4ABE8AA-FC44-41CF-B8F6-2FBABE480132")]
		Float ,
		[EnumMetaIdentification("10736B28-21EE-48F8-8609-47E81993DB67")]
		Integer ,
		[EnumMetaIdentification("6DC39932-7C48-4978-94A6-3D91FFCB61AE")]
		String ,
	}
}
