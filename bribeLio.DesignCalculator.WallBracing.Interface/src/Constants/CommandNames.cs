/*
 * Wall bracing command names, all inherited unchanged from the infrastructure CommandNames base.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.Constants
{
    public class CommandNames : Infrastructure.Interface.Constants.CommandNames
    {
    }
}
