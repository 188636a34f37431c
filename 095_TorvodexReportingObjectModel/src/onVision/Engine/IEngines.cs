/*
 * Contract for a registry of reporting engines keyed by EngineID: engines are added with a
 * callback and removed by ID, lookups return an engine context or, by EngineContextID, a report
 * context, and events announce additions and removals.
 */
using System;
using Torvodex.Reporting.Base;

namespace Torvodex.Reporting.ObjectModel.onVision.Engine
{
    /// <summary>
    /// Defines an interface to organize Reporting Engines
    /// </summary>
    public interface IEngines
    {
        int Count { get; }

        /// <summary>
        /// Starts the Engine.
        /// </summary>
        void AddEngine(EngineID engineid, IEngineCallback cb);
        /// <summary>
        ///  Shutdown the Engine.
        /// </summary>
        void RemoveEngine(EngineID engineid);

        IEngineContext FindEngineContext(EngineID engineid);
        IReportContext FindReportContext(EngineContextID enginecontextid);

        /// <summary>
        /// Indexer forms of the two Find methods, one per key type.
        /// </summary>
        IReportContext this[EngineContextID enginecontext] { get; }
        IEngineContext this[EngineID engineid] { get; }

        event EventHandler<EngineAddedEventArgs> OnEngineAdded;
        event EventHandler<EngineRemovedEventArgs> OnEngineRemoved;

        void SaveReportVariablesValues(EngineContextID engineFrom, EngineContextID engineTo);

        /// <summary>
        /// Unlike SaveReportVariablesValues, takes an ECopyVariablesType choosing which variables
        /// are copied.
        /// </summary>
        void CopyReportVariables(EngineContextID engineFrom, EngineContextID engineTo, ECopyVariablesType variableTypes);

    }

}
