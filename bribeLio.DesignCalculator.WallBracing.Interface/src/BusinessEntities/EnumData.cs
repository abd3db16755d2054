/*
 * Defines the enumerated keys for building code, severity, story condition, bracing method and
 * type, alternate bracing, yes/no answers, seismic or wind category and wall location. All of
 * these enums except SeverityKey are marked Serializable. Members take implicit values counting up
 * from zero, so inserting or reordering members shifts the integer values of every later member.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public enum BuildingCodeKey
    {
        IRC_2006 = 0,
    }

    /// <summary>
    /// SeverityKey is the only enum here without the Serializable attribute.
    /// </summary>
    public enum SeverityKey
    {
        Low,
        Normal,
        Warning,
        Error
    }

    [Serializable]
    public enum ConditionSlashStoryKey
    {
        OneStory,
        TopOfTwoStory,
        TopOfThreeStory,
        FirstStoryOfTwoStroy,
        SecondStoryOfThreeStory,
        FirstStoryOfThreeStory,
        CrippleWalls
    }

    [Serializable]
    public enum BracingMethodKey
    {
        Method1,
        Method2,
        Method3,
        Method4,
        Method5,
        Method6,
        Method7,
        Method8,
        AlternateBracingOnly
    }

    [Serializable]
    public enum AlternateBracingKey
    {
        bribeLioShearBrace,
        IRC_AlternateBracedWallPanels,
        None
    }

    [Serializable]
    public enum BooleanYesOrNoKey
    {
        No,
        Yes
    }

    [Serializable]
    public enum SeismicWindDesignCategoryKey
    {
        AandBorWind_LT_100mph,
        CorWind_LT_110mph,
        D0orWind_LT_110mph,
        D1orWind_LT_110mph,
        D2orWind_LT_110mph
    }

    [Serializable]
    public enum BracingTypeKey
    {
        /// <summary>
        /// Method1 through Method8 hold the values 0 to 7 here, as they do in BracingMethodKey, and
        /// the later members continue from 8.
        /// </summary>
        Method1,
        Method2,
        Method3,
        Method4,
        Method5,
        Method6,
        Method7,
        Method8,
        ISB12,
        ISB18,
        ISP16,
        ISP18,
        ISP24,
        IRC28,
        IRC32,
        IRC38,
        IRC42,
    }

    [Serializable]
    public enum WallLocationKey
    {
        ExteriorWall,
        InteriorWall
    }
}
