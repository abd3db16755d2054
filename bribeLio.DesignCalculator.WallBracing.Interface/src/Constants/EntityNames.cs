/*
 * Adds the MainProblem entity name to the entity names inherited from infrastructure.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.Constants
{
    public class EntityNames : Infrastructure.Interface.Constants.EntityNames 
    {
        public const string MainProblem = "Main Problem";
    }
}
