using System;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.ObjectModel;

namespace Torvodex.Reporting.Common
{
    /// <summary>
    /// The subsystems an application connection opens: its OLAP subsystem and its report catalogs.
    /// Their types lie above Torvodex.Reporting.Common, where IApplicationConnection is declared, so
    /// a connection implements this interface beside it and callers reach both through the
    /// connection's properties below.
    /// </summary>
    public interface IApplicationConnectionSubSystems
    {
        IOlapSubSystem OlapSubSystem { get; }
        IConnectionReportCatalog ReportCatalog { get; }
        Torvodex.Common.ObjectModel.ICommonSubSystem CommonSubSystem { get; }
    }

    public static class ApplicationConnectionSubSystems
    {
        extension(IApplicationConnection connection)
        {
            public IOlapSubSystem OlapSubSystem
            {
                get { return ((IApplicationConnectionSubSystems)connection).OlapSubSystem; }
            }

            public IConnectionReportCatalog ReportCatalog
            {
                get { return ((IApplicationConnectionSubSystems)connection).ReportCatalog; }
            }

            /// <summary>The common subsystem (variables, strings, language) of the connection's project.</summary>
            public Torvodex.Common.ObjectModel.ICommonSubSystem CommonSubSystem
            {
                get { return ((IApplicationConnectionSubSystems)connection).CommonSubSystem; }
            }
        }
    }
}
