/*
 * Two event data types: one carries a WallBracingProblem together with its active WallLine, and
 * the other carries a lone WallLine. All of their properties are settable and stay null until
 * assigned.
 */
using System;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class WallBracingProblemEventArgs : System.EventArgs
    {
        protected WallBracingProblem problem;

        public WallBracingProblem Problem
        {
            get { return problem; }
            set { problem = value; }
        }

        /// <summary>
        /// ActiveWallLine is stored separately from Problem, so nothing here checks that it belongs
        /// to that problem.
        /// </summary>
        protected WallLine activeWallLine;

        public WallLine ActiveWallLine
        {
            get { return activeWallLine; }
            set { activeWallLine = value; }
        }
    }

    public class WallLineEventArgs : System.EventArgs
    {
        private WallLine _WallLine;

        public WallLine WallLine
        {
            get { return _WallLine; }
            set { _WallLine = value; }
        }
    }
}
