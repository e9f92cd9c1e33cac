// TorvoZo.Windows.Forms: shows a report document: its title and its rows in a grid.
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace TorvoZo.Windows.Forms
{
    public class ReportViewerControl : UserControl
    {
        private readonly Label _title = new Label { Dock = DockStyle.Top, Height = 22, Font = new Font(FontFamily.GenericSansSerif, 10, FontStyle.Bold) };
        private readonly DataGridView _grid = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill };
        private ReportDocument _reportDocument;

        public ReportViewerControl()
        {
            // Controls added later are docked first, so the title, added last, takes the top edge
            // and the grid, added first, fills whatever space is left.
            Controls.Add(_grid);
            Controls.Add(_title);
        }

        public enum ActionButtonsLocationEnum { None, Top, Bottom }

        /// <summary>Where the print and export buttons stand (None: no buttons).</summary>
        public ActionButtonsLocationEnum ActionButtonsLocation { get; set; }

        public ReportDocument ReportDocument
        {
            get { return _reportDocument; }
            set
            {
                _reportDocument = value;
                // A null document empties both the title and the grid, so setting null clears what
                // was shown.
                _title.Text = value == null ? string.Empty : value.SummaryInfo.ReportTitle;
                _grid.DataSource = value == null ? null : value.Data;
            }
        }
    }
}
