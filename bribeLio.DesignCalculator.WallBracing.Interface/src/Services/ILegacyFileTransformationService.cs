using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.Services
{
    /// <summary>
    /// Provides legacy to current bribeLio.WallBracing file transform service
    /// </summary>
    public interface ILegacyFileTransformationService
    {
        WallBracingProblem OpenLegacyFile(string filepath);
    }
}
