/*
 * Event data carrying the changed WallBracingProblem through a settable property that stays null
 * unless the raiser assigns it.
 */
using System;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class ProblemChangedEventArgs : System.EventArgs
    {
        private WallBracingProblem problem;

        public WallBracingProblem Problem
        {
            get { return problem; }
            set { problem = value; }
        }
    }

}
