/*
 * Enum of outcomes from running an action. It is hidden in the type library, aerError is -1,
 * aerNoActionDefined is 0, and every other outcome is positive.
 */
namespace Torvodex.onVision.InteropSpreadsheet
{
    using System.Runtime.InteropServices;

    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public enum ActionExecutionResult
    {
        aerBatchPrint = 4,
        aerCloseDialog = 7,
        aerError = -1,
        aerExportReport = 5,
        aerFinished = 1,
        aerMultipleAvailable = 2,
        aerNoActionDefined = 0,
        aerOpenDialog = 6,
        aerSelectMember = 3
    }
}
