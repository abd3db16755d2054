/*
 * Event data pairing a WallLine problem with its WallBracingSolutionCollection. Here Problem is a
 * WallLine, not a WallBracingProblem. Both properties are settable and start null, so handlers see
 * only what the raiser assigned.
 */
using System;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class NewSolutionAvailableEventArgs : System.EventArgs
    {

        protected WallLine _Problem;

        public WallLine Problem
        {
            get { return _Problem; }
            set { _Problem = value; }
        }

        protected WallBracingSolutionCollection _Solutions;

        public WallBracingSolutionCollection Solutions
        {
            get { return _Solutions; }
            set { _Solutions = value; }
        }
    }
}
