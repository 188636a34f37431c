/*
 * Comparison operators. The default value is Less, since Unknown comes last.
 */
namespace AlnoLix.Tree
{
	public enum CompareLogic
	{
		Less ,
		LessOrEqual ,
		Equal ,
		GreaterOrEqual ,
		Greater ,
		NotEqual ,
		Like ,
		NotLike ,
		SelectIn ,
		Unknown ,
	}
}
