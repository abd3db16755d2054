/*
 * Defines the state machine that tracks a wall bracing problem through loading, editing, saving
 * and destruction. setTransitions lists which trigger moves the problem from one state to the
 * next, and setActivities attaches a named activity to each of four states. Copy produces another
 * life cycle that takes this instance's two maps and starts again from Start.
 */
namespace bribeLio.DesignCalculator.WallBracing.LifeCycles
{
    using Infrastructure.Interface.BusinessEntities;
    using Infrastructure.Interface.Services;
    using WallBracing.Interface.BusinessEntities;
    using Infrastructure.Module.EntityLifeCycles;
    using Microsoft.Practices.CompositeUI;

    public class WallBracingProblemLifeCycle : LifeCycleBase<bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallBracingProblem>
    {
        public WallBracingProblemLifeCycle(WorkItem item)
            : base(item)
        {
        }

        public WallBracingProblemLifeCycle()
            : base()
        {
        }

        #region LifeCycleBase abstract overrides
        /// <summary>
        /// Gets a copy of the Life Cycle.
        /// </summary>
        /// <returns>A copy of the Life Cycle</returns>
        public override ILifeCycle Copy()
        {
            WallBracingProblemLifeCycle lifeCycleCopy;
            lifeCycleCopy = new WallBracingProblemLifeCycle();
            // The copy takes this instance's transition and activity maps through their properties
            // rather than building its own. It is then reset to Start, so it does not inherit the
            // source's current state.
            lifeCycleCopy.StateTransitionMap = this.StateTransitionMap;
            lifeCycleCopy.StateActivityMap = this.StateActivityMap;
            lifeCycleCopy.setInitialState();
            return lifeCycleCopy;
        }

        protected override void setActivities()
        {
            // Each activity is created through the work item's Items collection and tagged with
            // the event name it carries.
            LifeCycleActivity activityLoad = this.workItem.Items.AddNew<LifeCycleActivity>();
            activityLoad.SetEventName("LoadProblem");
            LifeCycleActivity activityModify = this.workItem.Items.AddNew<LifeCycleActivity>();
            activityModify.SetEventName("ModifyProblem");
            LifeCycleActivity activitySave = this.workItem.Items.AddNew<LifeCycleActivity>();
            activitySave.SetEventName("SaveProblem");
            LifeCycleActivity activityDestroy = this.workItem.Items.AddNew<LifeCycleActivity>();
            activityDestroy.SetEventName("DestroyProblem");
            // Only Loaded, Dirty, Saved and Destroyed get an activity here; Start has no entry in
            // this map.
            this.stateActivityMap.Add(LifeCycleState.Loaded, activityLoad);
            this.stateActivityMap.Add(LifeCycleState.Dirty, activityModify);
            this.stateActivityMap.Add(LifeCycleState.Saved, activitySave);
            this.stateActivityMap.Add(LifeCycleState.Destroyed, activityDestroy);
        }

        protected override void setTransitions()
        {
            // Start can leave only through Load. A Load while Dirty keeps the problem Dirty,
            // whereas a Load while Saved returns it to Loaded.
            this.StateTransitionMap.Add(LifeCycleState.Start, LifeCycleTrigger.Load, LifeCycleState.Loaded);
            this.StateTransitionMap.Add(LifeCycleState.Loaded, LifeCycleTrigger.Load, LifeCycleState.Loaded);
            this.StateTransitionMap.Add(LifeCycleState.Loaded, LifeCycleTrigger.Modify, LifeCycleState.Dirty);
            this.StateTransitionMap.Add(LifeCycleState.Loaded, LifeCycleTrigger.Save, LifeCycleState.Saved);
            this.StateTransitionMap.Add(LifeCycleState.Loaded, LifeCycleTrigger.Destroy, LifeCycleState.Destroyed);
            this.StateTransitionMap.Add(LifeCycleState.Dirty, LifeCycleTrigger.Load, LifeCycleState.Dirty);
            this.StateTransitionMap.Add(LifeCycleState.Dirty, LifeCycleTrigger.Modify, LifeCycleState.Dirty);
            this.StateTransitionMap.Add(LifeCycleState.Dirty, LifeCycleTrigger.Save, LifeCycleState.Saved);
            this.StateTransitionMap.Add(LifeCycleState.Dirty, LifeCycleTrigger.Destroy, LifeCycleState.Destroyed);
            // Saved has no Save entry. Destroyed appears only as a target, never as a source, so
            // no trigger leads out of it.
            this.StateTransitionMap.Add(LifeCycleState.Saved, LifeCycleTrigger.Load, LifeCycleState.Loaded);
            this.StateTransitionMap.Add(LifeCycleState.Saved, LifeCycleTrigger.Modify, LifeCycleState.Dirty);
            this.StateTransitionMap.Add(LifeCycleState.Saved, LifeCycleTrigger.Destroy, LifeCycleState.Destroyed);
        }

        /// <summary>
        /// Sets the initial state of the Life Cycle
        /// </summary>
        protected override void setInitialState()
        {
            // Copy also calls this after it assigns the maps, which is why every copy begins at
            // Start.
            this.currentState = LifeCycleState.Start;
        }

        #endregion
    }
}
