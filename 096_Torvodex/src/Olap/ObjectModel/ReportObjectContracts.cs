using System;
using System.Collections.Generic;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.ObjectModel.onVision
{
    /// <summary>What of a report object changed.</summary>
    public enum ReportObjectProperty
    {
        Name,
        Definition
    }

    public class ReportObjectChangedEventArgs : EventArgs
    {
        public ReportObjectChangedEventArgs(ReportObjectProperty property)
        {
            Property = property;
        }

        public ReportObjectProperty Property { get; private set; }
    }

    /// <summary>An object of a report (onVision 2.x): a named list with its context object.</summary>
    public interface IReportObject
    {
        string Name { get; }
        IContextObject ContextObject { get; }
        Torvodex.Olap.ObjectModel.IList List { get; }
        event EventHandler<ReportObjectChangedEventArgs> Changed;
    }
}

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>The result of a list calculation as rows of named columns.</summary>
    public interface IListDataReader : IDisposable, Torvodex.Reporting.DatabaseObjectModel.IMemberDataReader
    {
        IEnumerable<string> Columns { get; }
    }

    /// <summary>Captions of the member properties that list columns read.</summary>
    public sealed class MemberPropertiesTranslator
    {
        private static readonly MemberPropertiesTranslator instance = new MemberPropertiesTranslator();

        private readonly Dictionary<string, string> captions = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "UNIQUE_NAME", "Unique name" },
            { "CAPTION", "Caption" },
            { "KEY", "Key" },
            { "NAME", "Name" },
            { "ID", "ID" }
        };

        public static MemberPropertiesTranslator Instance
        {
            get { return instance; }
        }

        /// <summary>The caption of a known property; any other property is shown by its name.</summary>
        public string GetCaption(string property)
        {
            string caption;
            return property != null && captions.TryGetValue(property, out caption) ? caption : property;
        }
    }
}
