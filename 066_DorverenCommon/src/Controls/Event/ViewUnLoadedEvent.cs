/*
 * Two Prism event-aggregator event types, each published with a string payload.
 */
using Microsoft.Practices.Prism.Events;

namespace Dorveren.Common.Controls.Event
{
    public class ViewUnLoadedEvent : CompositePresentationEvent<string>
    {
    }

    public class ModuleLoadedEvent : CompositePresentationEvent<string>
    {
    }
}
