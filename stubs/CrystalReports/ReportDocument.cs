// Stand-in of CrystalDecisions.CrystalReports.Engine (the Crystal Reports engine is not to be had here):
// a report document holds its title and the data table it shows; ReportViewerControl draws it.
using System.Data;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDocument : System.ComponentModel.Component
    {
        public SummaryInfo SummaryInfo { get; } = new SummaryInfo();

        /// <summary>The rows that the report shows.</summary>
        public DataTable Data { get; private set; }

        public void SetDataSource(DataTable data)
        {
            Data = data;
        }

        public void Close()
        {
            Data = null;
        }
    }

    public class SummaryInfo
    {
        public string ReportTitle { get; set; }
    }
}
