/*
 * Bindable list of WallLineDimension choices for data-bound controls.
 */
using System.ComponentModel;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class WallLineDimensionCollection : BindingList<WallLineDimension>
    {
    }
}
