/*
 * Bindable list of WallLocation items that raises list-change notifications for data binding.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class WallLocationCollection : System.ComponentModel.BindingList<WallLocation> 
    {

    }
}
