/*
 * Container record: passing true to the base makes the base constructor read every child entry
 * from its contents.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherBStoreContainer.
	/// </summary>
	public class EscherBStoreContainer : EscherBaseRecord
	{
		public EscherBStoreContainer(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.BStoreContainer, length, version, offset, record, true)
		{

		}
	}
}
