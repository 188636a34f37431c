/*
 * Names three filter categories, Constant, CellRef and Prompt, whose values are 0, 1 and 2 by
 * declaration order.
 */
namespace Agora.ReportDesk.Documents.Executive.Publishing
{
	internal enum ExecutiveFilterCategorys
	{
		Constant,
		CellRef,
		Prompt
	}
}
