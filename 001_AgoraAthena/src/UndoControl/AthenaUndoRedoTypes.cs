/*
 * Kinds of undoable events; each event class returns one through its Type property. Members are
 * numbered implicitly from zero in declared order, so reordering them changes their values.
 */
namespace Agora.Athena.UndoControl
{
    public enum AthenaUndoRedoTypes
    {
        Change,
        Format,
        MoveCells,
        Resize,
        ResizeColumn,
        ResizeRow,
        Style,
        ReferenceError,
        Recalculation,
        NamedRange,      
        Hyperlink
    }
}
