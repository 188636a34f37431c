using System;
using AlnoLix.Tools;
using Msg = AlnoLix.Resource.Strings_Exceptions;

namespace AlnoLix.Tree
{
	[Serializable]
	public class CheckedOutByAnotherUserException : DWCoreException
	{
		public CheckedOutByAnotherUserException(string type, Guid id, string user)
			: base(1500, Msg.Exp_Tree_CheckedOutByAnotherUserException, type, id, user) { }
	}

	/// <summary>The member does not exist in the repository or is not accessible.</summary>
	[Serializable]
	public class MemberDoesNotExistOrIsNotAccessibleException : DWCoreException
	{
		public MemberDoesNotExistOrIsNotAccessibleException(string type, Guid id)
			: base(1501, Msg.Exp_Tree_MemberDoesNotExistOrIsNotAccessibleException, type, id) { }
		public MemberDoesNotExistOrIsNotAccessibleException(string type, string name)
			: base(1501, Msg.Exp_Tree_MemberDoesNotExistOrIsNotAccessibleException, type, name) { }
		public MemberDoesNotExistOrIsNotAccessibleException(string type, int index)
			: base(1501, Msg.Exp_Tree_MemberDoesNotExistOrIsNotAccessibleException, type, index) { }
	}

	[Serializable]
	public class DeletedMemberStillReferencedException : DWCoreException
	{
		public DeletedMemberStillReferencedException(string type, Guid id)
			: base(1502, Msg.Exp_Tree_DeletedMemberStillReferencedException, type, id) { }
	}

	[Serializable]
	public class MemberIsNotCheckedOutException : DWCoreException
	{
		public MemberIsNotCheckedOutException(string type, Guid id)
			: base(1503, Msg.Exp_Tree_MemberIsNotCheckedOutException, type, id) { }
	}

	[Serializable]
	public class InconsistentMemberPropertyException : DWCoreException
	{
		public enum Property
		{
			ID, Root, Name
		}

		public InconsistentMemberPropertyException(Property property, string type, Guid idExpected, Guid id)
			: base(1504, GetMessage(property), type, idExpected, id) { }

		private static string GetMessage(Property property)
		{
			switch (property)
			{
				case Property.ID:
					return Msg.Exp_Tree_InconsistentMemberPropertyException_ID;
				case Property.Root:
					return Msg.Exp_Tree_InconsistentMemberPropertyException_Root;
				case Property.Name:
					return Msg.Exp_Tree_InconsistentMemberPropertyException_Name;
				default:
					return "<wrong property>";
			}
		}
	}

	[Serializable]
	public class MemberAlreadyDeletedException : DWCoreException
	{
		public MemberAlreadyDeletedException(string type, Guid id)
			: base(1505, Msg.Exp_Tree_MemberAlreadyDeletedException, type, id) { }
	}

	[Serializable]
	public class CollectionIsReadOnlyException : DWCoreException
	{
		public CollectionIsReadOnlyException(string type)
			: base(1509, Msg.Exp_Tree_CollectionIsReadOnlyException_Add, type) { }
		public CollectionIsReadOnlyException(string type, Guid id)
			: base(1509, Msg.Exp_Tree_CollectionIsReadOnlyException_Checkout, type, id) { }
	}

	[Serializable]
	public class NotLoggedInException : DWCoreException
	{
		public NotLoggedInException()
			: base(1514, Msg.Exp_Tree_NotLoggedInException) { }
	}

	[Serializable]
	public class EmptyMemberPropertyException : DWCoreException
	{
		public EmptyMemberPropertyException(string type, Guid id, string property)
			: base(1515, Msg.Exp_Tree_EmptyMemberPropertyException, type, id, property) { }
	}
}
