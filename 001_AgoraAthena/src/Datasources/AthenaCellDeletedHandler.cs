namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that it has been deleted
    /// </summary>
    /// <param name="cell">AthenaCell that has been deleted</param>
    public delegate void AthenaCellDeletedHandler(AthenaCell cell);
}
