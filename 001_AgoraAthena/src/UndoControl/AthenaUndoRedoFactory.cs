/*
 * Rebuilds a saved undo/redo event from a binary stream. The caller supplies the event type, the
 * factory creates the matching AthenaUndoRedoEvent subclass, and that object then reads its own
 * fields from the reader.
 */
using System.IO;

namespace Agora.Athena.UndoControl
{
    /// <summary>
	/// Athena revision factory
	/// </summary>
    class AthenaUndoRedoFactory
	{
		/*
		 * Factory function to create a new AthenaUndoRedoEvent from a BinaryReader stream of data
		 * */
        public static AthenaUndoRedoEvent Load(BinaryReader br, AthenaUndoRedoTypes type)
		{
			AthenaUndoRedoEvent r = null;
			// Each listed AthenaUndoRedoTypes value maps to its own event class, created empty, so
			// the reader must be positioned at the start of that event's data.
			switch (type)
			{
				case AthenaUndoRedoTypes.NamedRange:                    
					r = new AthenaUndoRedoNamedRangeEvent();
					break;
				case AthenaUndoRedoTypes.Recalculation:
					r = new AthenaUndoRedoRecalculationEvent();
					break;
				case AthenaUndoRedoTypes.ReferenceError:
					r = new AthenaUndoRedoReferenceErrorEvent();
					break;
				case AthenaUndoRedoTypes.MoveCells:
					r = new AthenaUndoRedoMoveEvent();
					break;
				case AthenaUndoRedoTypes.ResizeColumn:
					r = new AthenaUndoRedoColumnResizeEvent();
					break;
				case AthenaUndoRedoTypes.ResizeRow:
					r = new AthenaUndoRedoRowResizeEvent();
					break;
                case AthenaUndoRedoTypes.Resize:
					r = new AthenaUndoRedoResizeEvent();
					break;					
				case AthenaUndoRedoTypes.Change:
                    r = new AthenaUndoRedoChangeEvent();
					break;					
                case AthenaUndoRedoTypes.Format:
					r = new AthenaUndoRedoFormatEvent();
					break;	
                case AthenaUndoRedoTypes.Style:
					r = new AthenaUndoRedoStyleEvent();
					break;					
                case AthenaUndoRedoTypes.Hyperlink:
					r = new AthenaUndoRedoHyperlinkEvent();
					break;					
			}
			// All stream reading happens here, after the type is fixed, so how many bytes are
			// consumed depends on the chosen subclass.
			r.Load(br);
            
            return r;
		}
    }
}
