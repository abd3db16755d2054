/*
 * UI extension site names, inherited unchanged from the infrastructure base class.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.Constants
{
    public class UIExtensionSiteNames : Infrastructure.Interface.Constants.UIExtensionSiteNames 
    {
    }
}
