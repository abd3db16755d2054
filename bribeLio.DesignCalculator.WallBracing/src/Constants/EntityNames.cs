/*
 * Adds no entity names of its own and inherits the whole shared wall-bracing set.
 */
namespace bribeLio.DesignCalculator.WallBracing.Constants
{
    public class EntityNames : bribeLio.DesignCalculator.WallBracing.Interface.Constants.EntityNames
    {

    }
}
