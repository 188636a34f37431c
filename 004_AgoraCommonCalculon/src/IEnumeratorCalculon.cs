using System.Collections.Generic;

namespace Agora.Common.Calculon
{
  /// <summary>
  /// Adds two-dimensional movement to an ordinary enumerator, so a collection can be walked by rows
  /// and by columns.
  /// </summary>
  public interface IEnumeratorCalculon<T>
    : System.Collections.Generic.IEnumerator<T>
  {
    /// <summary>
    /// Moves downward in the collection if possible.
    /// </summary>
    /// <param name="count">The number of rows to move.</param>
    /// <returns>True if movement was successful.</returns>
    bool MoveDown(int count);

    /// <summary>
    /// Moves across in the collection if possible.
    /// </summary>
    /// <param name="count">The number of columns to move.</param>
    /// <returns>true if movement was successful.</returns>
    bool MoveAcross(int count);
  }
}
