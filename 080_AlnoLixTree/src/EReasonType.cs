/*
 * Object states Normal, Deleted, Checkedout and Inserted; Normal is zero, the default.
 */
namespace AlnoLix.Tree
{
	public enum EReasonType
	{
        Normal ,
		Deleted ,
		Checkedout ,
		Inserted ,
	}
}
