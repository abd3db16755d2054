/*
 * Event data carrying a WallBracingSolutionCollection through a settable property backed by a
 * protected field.
 */
using System;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class SolutionsChangedEventArgs : System.EventArgs
    {
        protected WallBracingSolutionCollection solutions;

        public WallBracingSolutionCollection Solutions
        {
            get { return solutions; }
            set { solutions = value; }
        }
    }
}
