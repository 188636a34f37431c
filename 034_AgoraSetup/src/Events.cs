/*
 * Declares the callback signatures that setup components use to notify listeners. Each one passes
 * the sender, and the three progress-message handlers also pass a text argument.
 */
using System;

namespace Agora.Setup
{
    #region General Delegates

    /// <summary>
    /// Every delegate here returns void, so invoking a multicast instance runs each subscriber in
    /// order and has no result to combine.
    /// </summary>
    public delegate void UserConfigurationEventHandler(object sender);
    public delegate void SecurityViewEventHandler(object sender);
    public delegate void SerialisationDetailsHandler(object sender);
    public delegate void UserProfileProgressMessageEventHandler(object sender, String xPara);
    public delegate void AllocationListEventHandler(object sender);
    public delegate void UserConfigurationProgressMessageEventHandler(object sender, String xPara);
    public delegate void RemoteUserProgressMessageEventHandler(object sender, String xPara);

    #endregion

    #region ProfilerListEventHandler

    public delegate void ProfileListEventHandler(object sender);

    #endregion

    #region RemoteUserEventHandler

    public delegate void RemoteUserEventHandler(object sender);

    #endregion

    #region LoggingListEventHandler

    public delegate void LoggingListEventHandler(object sender);

    #endregion
}
