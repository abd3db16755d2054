/*
 * Event data carrying a single selected WallBracingSolution through a settable property whose
 * protected backing field subclasses can also set directly.
 */
using System;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class SolutionSelectedEventArgs : System.EventArgs
    {
        protected WallBracingSolution _SelectedSolution;
        public WallBracingSolution SelectedSolution
        {
            get
            {
                return _SelectedSolution;
            }
            set
            {
                _SelectedSolution = value;
            }
        }

    }
}
