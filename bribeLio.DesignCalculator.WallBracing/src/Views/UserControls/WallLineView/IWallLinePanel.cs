using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineView
{
    public interface IWallLinePanel
    {
        WallBracingSolution Solution { get; set; }
    }
}
