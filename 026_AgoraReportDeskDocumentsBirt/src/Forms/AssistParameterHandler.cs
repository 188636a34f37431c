namespace Agora.ReportDesk.Documents.Birt.Forms
{
    /// <summary>
    /// Raised by a text parameter entry when the user asks for help with the parameter's value.
    /// </summary>
    public delegate void AssistParameterHandler();
}
