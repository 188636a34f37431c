using System.Windows.Forms;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.Forms.InsertElements
{
    /// <summary>What is inserted (clipboard or drag data) and which options the insert dialog offers.</summary>
    public class InsertElementsInfo
    {
        public InsertElementsInfo(IApplicationContext appContext, IDataObject data)
        {
            AppContext = appContext;
            Data = data;
        }

        public IApplicationContext AppContext { get; private set; }

        public IDataObject Data { get; private set; }

        /// <summary>Whether the OLAP browser is shown where the data holds no elements.</summary>
        public bool ShowOlapBrowser { get; set; }

        public bool DirectionOptionEnabled { get; set; }

        public bool InsertNameOptionEnabled { get; set; }

        /// <summary>The captions of the attributes the elements carry.</summary>
        public string[] Attributes;
    }
}
