// Stand-in for the ADODB COM library's enums: the members that the program's callers name.
namespace ADODB
{
    public enum CursorTypeEnum { adOpenUnspecified = -1, adOpenForwardOnly = 0, adOpenKeyset = 1, adOpenDynamic = 2, adOpenStatic = 3 }

    public enum LockTypeEnum { adLockUnspecified = -1, adLockReadOnly = 1, adLockPessimistic = 2, adLockOptimistic = 3, adLockBatchOptimistic = 4 }

    public enum CursorLocationEnum { adUseServer = 2, adUseClient = 3 }

    public enum ExecuteOptionEnum { adOptionUnspecified = -1, adExecuteNoRecords = 128 }

    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }

    public enum DataTypeEnum
    {
        adEmpty = 0, adSmallInt = 2, adInteger = 3, adDouble = 5, adBoolean = 11, adBigInt = 20,
        adBinary = 128, adChar = 129, adNumeric = 131, adDBTimeStamp = 135, adVarChar = 200
    }
}
