/*
 * Ties a reporting subsystem to an application connection and a native callback table, and
 * attaches handlers to a report's variable collection and to each variable in it.
 * SubscribeVariablesEvents and UnsubscribeVariablesEvents look up the collection by engine context
 * and report GUID, so both calls need the same pair for the handlers to come off again. When the
 * collection starts refreshing, the per-variable handlers are taken off every variable it holds at
 * that moment.
 */
using System;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel.onVision;
using Torvodex.Reporting.ObjectModel.onVision.Engine;

unsafe internal partial class ReportingSubSystemContainer : IDisposable
{
    /// <summary>
    /// The connection and callback table are kept as passed in; the constructor checks neither for
    /// null.
    /// </summary>
    IApplicationConnection m_pConnection;
    CMTBridgeCallbacks*     m_pCallbacks;

    public ReportingSubSystemContainer(IApplicationConnection pConnection, CMTBridgeCallbacks* pCallbacks)
    {
        m_pConnection   = pConnection;
        m_pCallbacks    = pCallbacks;
    }

    void DisposeManaged()
    {

    }

    public void Detach()
    {
    }

    #region Variable Event Subscription
    public void SubscribeVariablesEvents(EngineContextID engine, string reportGuid)
    {
        // When the lookup returns null, the method returns without subscribing anything.
        IReportVariables pVariables = GetReportVariables(engine, reportGuid);
        if(pVariables != null)
        {
            // Collection-level handlers are attached before the loop, so the variables already
            // present get their handlers from the loop, while later additions are reported through
            // OnVariableAdded.
            pVariables.Added += new EventHandler<ReportVariableEventArgs>(OnVariableAdded);

            pVariables.Refreshing += new EventHandler<EventArgs>(OnVariablesRefreshing);
            pVariables.Refreshed  += new EventHandler<EventArgs>(OnVariablesRefreshed);

            foreach(IReportVariable pVariable in pVariables)
            {
                SubscribeVariableEvents(pVariable);
            }
        }             
    }

    public void UnsubscribeVariablesEvents(EngineContextID engine, string reportGuid)
    {
        IReportVariables pVariables = GetReportVariables(engine, reportGuid);
        if(pVariables != null)
        {
            // Removing a newly built delegate works because delegates compare equal by target and
            // method, so this removes the one added earlier with this instance's handler.
            pVariables.Added -= new EventHandler<ReportVariableEventArgs>(OnVariableAdded);
            
            pVariables.Refreshing -= new EventHandler<EventArgs>(OnVariablesRefreshing);
            pVariables.Refreshed  -= new EventHandler<EventArgs>(OnVariablesRefreshed);

            foreach(IReportVariable pVariable in pVariables)
            {
                UnsubscribeVariableEvents(pVariable);
            }
        }            
    }

    void SubscribeVariableEvents(IReportVariable pVariable)
    {
        // Null entries in the collection are skipped.
        if(pVariable != null)
        {
            pVariable.Refreshed += new EventHandler<EventArgs>(OnVariableRefreshed);
            pVariable.Updated   += new EventHandler<EventArgs>(OnVariableUpdated);
            pVariable.Deleted   += new EventHandler<EventArgs>(OnVariableDeleted);
            pVariable.ValueChanged    += new EventHandler<ReportVariableEventArgs>(OnVariableValueChanged);
            pVariable.PropertyChanged += new EventHandler<ReportVariablePropertyChangedEventArgs>(OnVariablePropertyChanged);
        }
    }

    void UnsubscribeVariableEvents(IReportVariable pVariable)
    {
        if(pVariable != null)
        {
            pVariable.Refreshed -= new EventHandler<EventArgs>(OnVariableRefreshed);
            pVariable.Updated   -= new EventHandler<EventArgs>(OnVariableUpdated);
            pVariable.Deleted   -= new EventHandler<EventArgs>(OnVariableDeleted);
            pVariable.ValueChanged    -= new EventHandler<ReportVariableEventArgs>(OnVariableValueChanged);
            pVariable.PropertyChanged -= new EventHandler<ReportVariablePropertyChangedEventArgs>(OnVariablePropertyChanged);
        }
    }
    #endregion

    #region IReportVariables Event Handlers

    void OnVariablesRefreshing(object sender, EventArgs e)
    {
        IReportVariables pVariables = sender as IReportVariables;
        if(pVariables != null)
        {
            foreach(IReportVariable pVariable in pVariables)
            {
                // This detaches from the variables held when the refresh starts, so no
                // per-variable handler stays attached through the refresh.
                UnsubscribeVariableEvents(pVariable);
            }
        }
    }
    #endregion

    #region IDisposable Members

    protected virtual void Dispose(bool disposing)
    {
        if (!disposing)
            DisposeManaged();
    }

    public void Dispose()
    {
        Dispose(true);
        // Dispose(true) runs first; suppressing finalization afterwards tells the runtime not to
        // finalize this object later.
        GC.SuppressFinalize(this);
    }

    #endregion
}
