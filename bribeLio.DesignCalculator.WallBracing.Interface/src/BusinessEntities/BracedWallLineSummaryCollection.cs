/*
 * Bindable list of BracedWallLineSummary records with change notifications for binding.
 */
using System.ComponentModel;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class BracedWallLineSummaryCollection : BindingList<BracedWallLineSummary>
    {
    }
}
