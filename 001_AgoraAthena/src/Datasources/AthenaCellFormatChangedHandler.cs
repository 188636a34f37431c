namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Used by an <see cref="AthenaCell"/> to notify that its <see cref="AthenaFormat">format</see> has changed
    /// </summary>
    /// <param name="cell"><see cref="AthenaCell"/> that fired the change</param>
    public delegate void AthenaCellFormatChangedHandler(AthenaCell cell);
}
