/*
 * Connects a wall-bracing solution view to the rest of its work item through event-broker topics.
 * Subscribed topics for a changed wall line or changed solutions refresh the view with the new
 * solution list. Public methods publish requests for solutions, a chosen solution, a problem
 * change or a picture key as work-item-scoped events. GetDefaultSolution stores a preferred
 * bracing method in a field, then searches the list with a predicate that reads that field.
 */
namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallBracingSolutionViewer
{
    using System;
    using Microsoft.Practices.CompositeUI.EventBroker;
    using bribeLio.DesignCalculator.Infrastructure.Interface;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
    using bribeLio.DesignCalculator.WallBracing.Interface.EventArgs;

    public class WallBracingSolutionViewerPresenter : Presenter<IWallBracingSolutionViewer>
    {
        /// <summary>
        /// Set by GetDefaultSolution and read only by SolutionForBracingMethodKey, so the predicate
        /// is meaningful only after a GetDefaultSolution call has assigned it.
        /// </summary>
        protected BracingMethod bracingMethod;
        public virtual void GetSolutions()
        {
            // Carries no data; subscribers to the SolutionRequest topic decide what to compute.
            OnSolutionRequest(new SolutionRequestEventArgs());
        }

        /// <summary>
        /// Called when the view is ready and attached
        /// to the Presenter. 
        /// </summary>
        public override void OnViewReady()
        {
            base.OnViewReady();
        }

        /// <summary>
        /// This method closes the current workItem
        /// </summary>
        public void OnCloseView()
        {
            this.CloseView();
        }

        [EventPublication("SolutionRequest", PublicationScope.WorkItem)]
        public event EventHandler<SolutionRequestEventArgs> SolutionRequest;

        protected virtual void OnSolutionRequest(SolutionRequestEventArgs eventArgs)
        {
            // Copying to a local means a subscriber detaching between the null check and the call
            // cannot cause a null invocation.
            EventHandler<SolutionRequestEventArgs> handler = SolutionRequest;
            if (handler != null)
                handler(this, eventArgs);
        }

        [EventPublication("topic//WallBracing//ShowPicture", PublicationScope.WorkItem)]
        public event EventHandler<EnumValueEventArgs> ShowPicture;

        public void ShowImage(AlternateBracing bracing)
        {
            EnumValueEventArgs e = new EnumValueEventArgs();
            // Only the key's enum name travels with the event, so this overload and the
            // BracingMethod overload are indistinguishable to subscribers.
            e.EnumValue = bracing.Key.ToString();
            ShowPicture(this, e);
        }

        [EventPublication("SolutionSelected", PublicationScope.WorkItem)]
        public event EventHandler<SolutionSelectedEventArgs> SolutionSelected;

        protected virtual void OnSolutionSelected(SolutionSelectedEventArgs eventArgs)
        {
            EventHandler<SolutionSelectedEventArgs> handler = SolutionSelected;
            if (handler != null)
                handler(this, eventArgs);
        }

        [EventPublication("ProblemChanged", PublicationScope.WorkItem)]
        public event EventHandler<ProblemChangedEventArgs> ProblemChanged;

        protected virtual void OnProblemChanged(ProblemChangedEventArgs eventArgs)
        {
            EventHandler<ProblemChangedEventArgs> handler = ProblemChanged;
            if (handler != null)
                handler(this, eventArgs);
        }

        public WallBracingSolution GetDefaultSolution(WallBracingSolutionCollection bracingSolutions)
        {
            // Reads the first solution unconditionally, so the collection must hold at least one;
            // the wall location of that first entry decides the preferred method for the whole
            // list.
            if (bracingSolutions[0].BracedWallLine.Location.Key == WallLocationKey.InteriorWall)
            {
                bracingMethod = new BracingMethod(BracingMethodKey.Method5);
            }
            else
            {
                bracingMethod = new BracingMethod(BracingMethodKey.Method3);
            }

            // Example: for an interior wall line whose list has no BracingIntoGarage solution,
            // nothing matches and the first solution is returned instead.
            WallBracingSolution defaultSolution = bracingSolutions.Find(SolutionForBracingMethodKey);

            if (defaultSolution == null)
            {
                defaultSolution = bracingSolutions[0];
            }

            return defaultSolution;
        }

        public void OnProblemChanged()
        {
            ProblemChangedEventArgs eventArgs = new ProblemChangedEventArgs();
            OnProblemChanged(eventArgs);
        }

        protected virtual bool SolutionForBracingMethodKey(WallBracingSolution Solution)
        {
            // Matches on the method key alone, so the first solution in list order with that key
            // wins.
            return (Solution.Method.Key == this.bracingMethod.Key);
        }

        public void ShowImage(BracingMethod method)
        {
            EnumValueEventArgs e = new EnumValueEventArgs();
            e.EnumValue = method.Key.ToString();
            ShowPicture(this, e);
        }

        public void SetSelectedSolution(WallBracingSolution SelectedSolution)
        {
            SolutionSelectedEventArgs eventArgs = new SolutionSelectedEventArgs();
            eventArgs.SelectedSolution = SelectedSolution;
            this.OnSolutionSelected(eventArgs);
        }

        [EventSubscription("topic://WallBracing/SelectedWallLineChanged", ThreadOption.UserInterface)]
        public void OnActiveWallLineChanged(Object sender, WallLineEventArgs eventArgs)
        {
            WallBracingSolution selectedSolution = eventArgs.WallLine.SelectedSolution;
            // The view is refreshed before the selection is applied, so the selected solution
            // belongs to the list now shown; a line with no selection leaves the view's default
            // state.
            base.View.Refresh(eventArgs.WallLine.Solutions);
            if(selectedSolution!=null)
                base.View.SetSelectedSolution(selectedSolution);
        }

        [EventSubscription("WallBracingSolutionsChanged", ThreadOption.UserInterface)]
        public void OnWallBracingSolutionsChanged(Object sender, SolutionsChangedEventArgs eventArgs)
        {
            // Unlike the wall-line change, this only reloads the list and restores no selection.
            View.Refresh(eventArgs.Solutions);
        }
    }
}
