/*
 * Three driver kinds; ODBO is value zero and therefore the default.
 */
namespace AlnoLix.Tree
{
	public enum AleaDriver
	{
		ODBO ,
		Native ,
		XMLA ,
	}
}
