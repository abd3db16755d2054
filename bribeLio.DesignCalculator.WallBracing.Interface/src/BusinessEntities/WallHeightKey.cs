/*
 * Wall heights from eight to twelve feet, valued zero through four in order.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public enum WallHeightKey
    {
        EightFeet,
        NineFeet,
        TenFeet,
        ElevenFeet,
        TwelveFeet,
    }
}
