/*
 * Shows one wall-bracing problem as a printable report. The object builder injects a new presenter
 * and the unit-of-measure service. WallBracingProblem must be set before the control loads,
 * because OnLoad asks the presenter for OnViewReady, which calls back into RefreshView.
 * RefreshView fills the job labels and the summary grid from two binding sources, and Print
 * previews the parent form with the button hidden.
 */
using System;
using System.Windows.Forms;
using Microsoft.Practices.CompositeUI.SmartParts;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using Microsoft.Practices.ObjectBuilder;
using Microsoft.Practices.CompositeUI;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using Microsoft.VisualBasic.PowerPacks.Printing;
using System.Drawing.Printing;


namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineSummaryReport
{
    [SmartPart()]
    public partial class WallLineSummaryReport : UserControl, IWallLineSummaryReport
    {

        #region "Fields/Variables/Events"

        protected WallBracingProblem _WallBracingProblem;
        protected IUnitOfMeasureService _Uomservice;

        #endregion

        #region Presenter

        private WallLineSummaryReportPresenter _presenter;

        /// <summary>
        /// Setting the presenter also points its View back at this control, so the presenter's call
        /// to View.RefreshView reaches this control.
        /// </summary>
        [CreateNew()]
        public WallLineSummaryReportPresenter Presenter
        {
            set
            {
                this._presenter = value;
                this._presenter.View = this;
            }
        }
        #endregion

        #region Services

        [ServiceDependency()]
        public IUnitOfMeasureService UomService
        {
            get
            {
                return this._Uomservice;
            }
            set
            {
                this._Uomservice = value;
            }
        }
        #endregion
        #region Model
        public WallBracingProblem WallBracingProblem
        {
            get
            {
                return this._WallBracingProblem;
            }
            set
            {
                this._WallBracingProblem = value;
            }

        }

        #endregion

        #region "Constructor"

        public WallLineSummaryReport()
        {
            InitializeComponent();
            btnPrint.Click += new EventHandler(btnPrint_Click);
        }
        #endregion

        #region "Methods"

        /// <summary>
        /// WallBracingProblem must already be assigned; with null, the first property read on it
        /// throws a NullReferenceException.
        /// </summary>
        public void RefreshView()
        {
            // The designer binds the Customer, Project, City, County and State labels to this
            // source.
            this._ProblemBindingSource.DataSource = WallBracingProblem;
            lblseismic.Text = WallBracingProblem.SeismicWindDesignCategory.Value;

            // A new collection is built on every call, so a second refresh replaces the rows
            // instead of appending to them.
            BracedWallLineSummaryCollection wallLineSummaryCollection = new BracedWallLineSummaryCollection();
            foreach (WallLine wall in WallBracingProblem.WallLines)
            {
                // Wall lines with no selected solution get no row, so if no line has a solution
                // the grid stays empty.
                if (wall.SelectedSolution != null)
                {
                    BracedWallLineSummary summary = new BracedWallLineSummary();
                    summary.Name = wall.Name;
                    // The length is passed to the service as text, and the service's converted
                    // result is what the grid shows.
                    summary.Length = UomService.Convert(wall.Length.ToString(), UOM.Metric, UOM.Imperial);
                    summary.Location = wall.Location.Value;
                    summary.ConditionStory = wall.ConditionSlashStory.Value;                    
                    summary.BracingRequired = wall.SelectedSolution.BracedWallRequired;
                    summary.BracingSupplied = wall.SelectedSolution.BracedWallSupplied;
                    summary.BracingDescription = wall.SelectedSolution.BracingDescription;

                    wallLineSummaryCollection.Add(summary);
                }
            }
            this.WallLineSummaryBindingSource.DataSource = wallLineSummaryCollection;
            // Mono's grid maps its columns to the rows only when it is bound, so it is bound again.
            this.dgvWallLineSummary.DataSource = null;
            this.dgvWallLineSummary.DataSource = this.WallLineSummaryBindingSource;
        }

        #region "Events/EventHandlers"

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // This is the first fill of the report, so the problem must be assigned before the
            // control is shown.
            this._presenter.OnViewReady();
            lblIRCVersionText.Text = global::bribeLio.DesignCalculator.WallBracing.Properties.Resources.IRC2006VersionString;
        }

        // Print the form
        private void btnPrint_Click(System.Object sender, System.EventArgs e)
        {
            try
            {
                
                // PageSettings margins are in hundredths of an inch, so 30 gives 0.3 inch on the
                // left and top, and 1 gives 0.01 inch on the right and bottom.
                PrinterSettings printerSettings = null;
                printerSettings = new System.Drawing.Printing.PrinterSettings();
                printerSettings.DefaultPageSettings.Margins.Left = 30;
                printerSettings.DefaultPageSettings.Margins.Bottom = 1;
                printerSettings.DefaultPageSettings.Margins.Top = 30;
                printerSettings.DefaultPageSettings.Margins.Right = 1;


                Microsoft.VisualBasic.PowerPacks.Printing.PrintForm withBlock = new Microsoft.VisualBasic.PowerPacks.Printing.PrintForm(components);

                withBlock.PrinterSettings = printerSettings;
                // The button is hidden so it does not appear in the captured image, and it is
                // shown again once Print returns.
                btnPrint.Visible = false;
                withBlock.PrintAction = System.Drawing.Printing.PrintAction.PrintToPreview;
                // This captures the whole parent form's client area, not only this control, and
                // shows it in a preview instead of sending it to a printer.
                withBlock.Print(ParentForm, Microsoft.VisualBasic.PowerPacks.Printing.PrintForm.PrintOption.ClientAreaOnly);


                btnPrint.Visible = true;
            }
            catch (InvalidPrinterException)
            {
                // Restores the button that was hidden before the print attempt.
                btnPrint.Visible = true;
                MessageBox.Show("Unable to print report. Please install printer and try again.");
            }
        }

        //IF OBJECTBUILDER IS HANDING OVER DISPOSE CLEANUP PROCESS TO UI, INCLUDE THE PRESENTER
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // When disposing is true, the presenter is disposed along with the control's
                // components.
                if ((_presenter != null))
                {
                    _presenter.Dispose();
                }
                if (((components != null)))
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion
        #endregion

    }
}
