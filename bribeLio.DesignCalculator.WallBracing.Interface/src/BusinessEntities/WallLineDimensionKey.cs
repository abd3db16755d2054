/*
 * Two wall line dimension keys: CenterOfOpenings is 0 and LeftToRight is 1.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public enum WallLineDimensionKey
    {
        CenterOfOpenings,
        LeftToRight
    }
}
