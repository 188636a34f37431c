/*
 * Lists seven actions, numbered from zero: PROMPT first and EMAIL last.
 */
namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    enum ActionType
    {
        PROMPT = 0,
        SAVE,
        PDF,
        PRINT,
        HTML,
        OFFICE,
        EMAIL
    }
}
