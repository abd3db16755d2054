/*
 * Smart part names, inherited unchanged from the infrastructure SmartPartNames class.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.Constants
{
    public class SmartPartNames : Infrastructure.Interface.Constants.SmartPartNames
    {
 
    }
}
