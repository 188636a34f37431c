using Agora.Athena.UndoControl;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Provides access to an <see cref="AthenaUndoRedoManager"/>
    /// </summary>
    public interface AthenaUndoControlProvider
    {
        /// <summary>
        /// Provides access to an <see cref="AthenaUndoRedoManager"/>.
        /// </summary>
        /// <value>Instance of <see cref="AthenaUndoRedoManager"/>.</value>
        AthenaUndoRedoManager UndoManager
        {
            // All undo records for the provider go through this one manager.
            get;
        }
    }

}
