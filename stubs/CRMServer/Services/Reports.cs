// Stand-in of the CRM server (Torvozo.Services): builds the report documents that the server hands
// out from the data it holds.
using System.Data;
using CrystalDecisions.CrystalReports.Engine;

namespace Torvozo.Services
{
    public static class Reports
    {
        public static ReportDocument Create(string title, params string[] columns)
        {
            ReportDocument report = new ReportDocument();
            report.SummaryInfo.ReportTitle = title;
            DataTable table = new DataTable(title);
            foreach (string column in columns)
            {
                table.Columns.Add(column);
            }
            report.SetDataSource(table);
            return report;
        }

        public static void AddRow(ReportDocument report, params object[] values)
        {
            report.Data.Rows.Add(values);
        }
    }
}
