/*
 * Event data for a solution request; it carries no values at all.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class SolutionRequestEventArgs : System.EventArgs
    {
    }
}
