namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that its style has changed.
    /// </summary>
    /// <param name="cell"><see cref="AthenaCell"/></param>
    public delegate void AthenaCellStyleChangedHandler(AthenaCell cell);
}
