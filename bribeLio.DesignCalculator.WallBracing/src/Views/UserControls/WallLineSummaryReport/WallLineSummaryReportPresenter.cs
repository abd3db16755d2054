/*
 * Presenter for the wall line summary report: once the view is ready it tells the view to refresh,
 * and on request it closes the view.
 */
using bribeLio.DesignCalculator.Infrastructure.Interface;


namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineSummaryReport
{
    public class WallLineSummaryReportPresenter : Presenter<IWallLineSummaryReport>
    {
        #region Methods

        public override void OnViewReady()
        {
            base.OnViewReady();
            View.RefreshView();
        }

        public void OnCloseView()
        {
            this.CloseView();
        }
        #endregion
    }
}
