/*
 * Arithmetic operations for paste special; None is the first, default member.
 */
namespace Agora.Athena.Datasources
{
    public enum AthenaPasteSpecialOperations
    {
        None,
        Add,
        Subtract,
        Multiply,
        Divide
    }
}
