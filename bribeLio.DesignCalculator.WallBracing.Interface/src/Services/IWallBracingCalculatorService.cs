/*
 * Service contract that turns one WallLine into a WallBracingSolutionCollection through either
 * GetSolutions or GetMultipleSolutions.
 */
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.Services
{
    public interface IWallBracingCalculatorService
    {
        WallBracingSolutionCollection GetSolutions(WallLine wall);
        WallBracingSolutionCollection GetMultipleSolutions(WallLine wall);
    }
}
