/*
 * Turns the text stored by the older tool into this module's business entities in two steps. Each
 * public method strips spaces and parses the text into an IRCWallBracingCalculator enum, ignoring
 * case. A private switch then maps that enum member to the matching key and wraps it in a new
 * entity. An unknown name makes Enum.Parse throw ArgumentException. A parsed value that no case
 * handles throws a plain Exception, except for alternate bracing, which falls back to
 * None. The class holds no state, so the calls can be made in any order.
 */
using System;
using IRCWallBracingCalculator;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
namespace bribeLio.DesignCalculator.WallBracing.Service
{
    public class EnumConversion
    {
        /// <summary>
        /// The text must equal a member name once its spaces are gone, so the underscores in the
        /// member names must already be in the stored text.
        /// </summary>
        public static SeismicWindDesignCategory SeismicDesignCategoryWindSpeed(string sdwc)
        {
            sdwc = removeSpaces(sdwc);
            return getSeismicWindDesignCategoryFromIRCSeismicDesignCateogryAndWindSpeed((SeismicDesignCateogryAndWindSpeed)Enum.Parse(typeof(SeismicDesignCateogryAndWindSpeed),sdwc,true));
        }
        public static ConditionSlashStory Condition2003(string cond2003)
        {
            cond2003 = removeSpaces(cond2003);
            return getConditionSlashStoryFromIRCCondition2003((IRCWallBracingCalculator.Condition2003)Enum.Parse(typeof(IRCWallBracingCalculator.Condition2003), cond2003, true));
        }
        /// <summary>
        /// Reads the DesignMethod text, and the result is matched against calculator solutions by
        /// its Key only.
        /// </summary>
        public static BracingMethod DesignMethods(string value)
        {
            value = removeSpaces(value);
            return getBracingMethodFromIRCTypeOfBraceMethod((TypeOfBraceMethod)Enum.Parse(typeof(TypeOfBraceMethod), value, true));
        }
        /// <summary>
        /// Example: "run ning" loses its spaces to become "running", which the case-insensitive
        /// parse matches to Running and the switch maps to LeftToRight.
        /// </summary>
        public static WallLineDimension WallLineDimension(string value)
        {
            value = removeSpaces(value);
            return getWallLineDimensionFromIRCWallLineDimensions((WallLineDimensions)Enum.Parse(typeof(WallLineDimensions), value, true));
        }
        public static bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallLocation WallLocation (string value)
        {
            value = removeSpaces(value);
            return getWallLocationFromIRCWallLocation ((IRCWallBracingCalculator.WallLocation)Enum.Parse(typeof(IRCWallBracingCalculator.WallLocation), value, true));
        }
        /// <summary>
        /// Unlike the other parsers, this one never throws for an unmatched parsed value; only a
        /// name that cannot be parsed fails.
        /// </summary>
        public static AlternateBracing BracingMethods (string value)
        {
            value = removeSpaces(value);
            return getAlternateBracingFromIRCBracingMethods ((IRCWallBracingCalculator.BracingMethods)Enum.Parse(typeof(IRCWallBracingCalculator.BracingMethods), value, true));
        }
	    /// <summary>
	    /// Removes only the space character, so tabs and other whitespace stay in the text and make
	    /// the parse fail. A null input throws NullReferenceException.
	    /// </summary>
	    private static string removeSpaces (string value)
	    { 
            return value.Replace(" ", "");
	    }
        /// <summary>
        /// Enum.Parse also accepts numeric text, so a number matching none of the five members
        /// below reaches the default and throws.
        /// </summary>
        private static SeismicWindDesignCategory getSeismicWindDesignCategoryFromIRCSeismicDesignCateogryAndWindSpeed(SeismicDesignCateogryAndWindSpeed category)
        {
            SeismicWindDesignCategoryKey swdcKey;
            switch (category)
            {
                case SeismicDesignCateogryAndWindSpeed.AandBorWind100mph:
                    swdcKey = SeismicWindDesignCategoryKey.AandBorWind_LT_100mph;
                    break;
                case SeismicDesignCateogryAndWindSpeed.CorWind110mph:
                    swdcKey = SeismicWindDesignCategoryKey.CorWind_LT_110mph;
                    break;
                case SeismicDesignCateogryAndWindSpeed.D0orWind110mph:
                    swdcKey = SeismicWindDesignCategoryKey.D0orWind_LT_110mph;
                    break;
                case SeismicDesignCateogryAndWindSpeed.D1orWind110mph:
                    swdcKey = SeismicWindDesignCategoryKey.D1orWind_LT_110mph;
                    break;
                case SeismicDesignCateogryAndWindSpeed.D2orWind110mph :
                    swdcKey = SeismicWindDesignCategoryKey.D2orWind_LT_110mph;
                    break;
                default:
                    // The base Exception type is thrown, so a caller catching a narrower type will
                    // not catch it.
                    throw new Exception("You didn't specify your Seismic Wind Cateogry");
            }
            return new SeismicWindDesignCategory(swdcKey);
        }
        /// <summary>
        /// Only Interior and Exterior are accepted, and any other parsed value throws.
        /// </summary>
        private static bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallLocation getWallLocationFromIRCWallLocation(IRCWallBracingCalculator.WallLocation wallLocation)
        {
            WallLocationKey wallLocationKey;
            switch (wallLocation)
            {
                case IRCWallBracingCalculator.WallLocation.Interior:
                    wallLocationKey = WallLocationKey.InteriorWall;
                    break;
                case IRCWallBracingCalculator.WallLocation.Exterior :
                    wallLocationKey = WallLocationKey.ExteriorWall;
                    break;
                default:
                    throw new Exception("You didn't specify your Wall Location");
            }
            return new bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallLocation(wallLocationKey);
        }
        /// <summary>
        /// Maps by name. The calculator's FirstStoryOfTwoStory is the key FirstStoryOfTwoStroy, so
        /// renaming a member in either enum means editing these cases by
        /// hand.
        /// </summary>
        private static ConditionSlashStory getConditionSlashStoryFromIRCCondition2003(IRCWallBracingCalculator.Condition2003 condition)
        {
            ConditionSlashStoryKey conditionSlashStoryKey;
            switch(condition)
            {
                case IRCWallBracingCalculator.Condition2003.OneStory:
                    conditionSlashStoryKey = ConditionSlashStoryKey.OneStory;
                    break;
                case IRCWallBracingCalculator.Condition2003.TopOfTwoStory:
                    conditionSlashStoryKey = ConditionSlashStoryKey.TopOfTwoStory;
                    break ;
                case IRCWallBracingCalculator.Condition2003.TopOfThreeStory:
                    conditionSlashStoryKey = ConditionSlashStoryKey.TopOfThreeStory;
                    break;
                case IRCWallBracingCalculator.Condition2003.FirstStoryOfTwoStory:
                    conditionSlashStoryKey = ConditionSlashStoryKey.FirstStoryOfTwoStroy;
                    break;
                case IRCWallBracingCalculator.Condition2003.SecondStoryOfThreeStory:
                    conditionSlashStoryKey = ConditionSlashStoryKey.SecondStoryOfThreeStory;
                    break;
                case IRCWallBracingCalculator.Condition2003.FirstStoryOfThreeStory:
                    conditionSlashStoryKey = ConditionSlashStoryKey.FirstStoryOfThreeStory;
                    break;
                case IRCWallBracingCalculator.Condition2003.CrippleWalls:
                    conditionSlashStoryKey = ConditionSlashStoryKey.CrippleWalls;
                    break;
                default:
                    throw new Exception("You didn't specify your Condition");
            }
            return new ConditionSlashStory( conditionSlashStoryKey);
        }
        /// <summary>
        /// Only the shear brace and the IRC alternate panels carry over, and every other parsed
        /// value becomes None rather than an error.
        /// </summary>
        private static AlternateBracing getAlternateBracingFromIRCBracingMethods(IRCWallBracingCalculator.BracingMethods bracing)
        {
            AlternateBracingKey alternateBrace;
            switch(bracing)
            {
                case IRCWallBracingCalculator.BracingMethods.bribeLioShearBrace:
                    alternateBrace = AlternateBracingKey.bribeLioShearBrace;
                    break;
                case IRCWallBracingCalculator.BracingMethods.IRCAlternateBraceWallPanels:
                    alternateBrace = AlternateBracingKey.IRC_AlternateBracedWallPanels;
                    break;
                default:
                    alternateBrace = AlternateBracingKey.None;
                    break;

            }
            return new AlternateBracing(alternateBrace);
        }
        
        /// <summary>
        /// The chosen key later decides how LegacyFileTransformationService turns each opening's
        /// stored distance into a position along the wall.
        /// </summary>
        private static WallLineDimension getWallLineDimensionFromIRCWallLineDimensions(WallLineDimensions dimensions)
        { 
            WallLineDimensionKey dimension;
            switch (dimensions)
            {
                case WallLineDimensions.Running :
                    dimension = WallLineDimensionKey.LeftToRight;
                    break;
                case WallLineDimensions.Center :
                    dimension = WallLineDimensionKey.CenterOfOpenings;
                    break;
                default:
                    throw new Exception("You didn't specify Running Dimensions");
            }
            return new WallLineDimension(dimension);
        }
        /// <summary>
        /// Maps eight members one to one by name, and any value outside them throws.
        /// </summary>
        private static BracingMethod getBracingMethodFromIRCTypeOfBraceMethod(TypeOfBraceMethod method)
        { 
            BracingMethodKey bracingMethod;
            switch (method)
            {
                case TypeOfBraceMethod.Method1:
                    bracingMethod = BracingMethodKey.Method1;
                    break;
                case TypeOfBraceMethod.Method2:
                    bracingMethod = BracingMethodKey.Method2;
                    break;
                case TypeOfBraceMethod.Method3:
                    bracingMethod = BracingMethodKey.Method3;
                    break;
                case TypeOfBraceMethod.Method7:
                    bracingMethod = BracingMethodKey.Method7;
                    break;
                case TypeOfBraceMethod.Method4:
                    bracingMethod = BracingMethodKey.Method4;
                    break;
                case TypeOfBraceMethod.Method5:
                    bracingMethod = BracingMethodKey.Method5;
                    break;
                case TypeOfBraceMethod.Method6:
                    bracingMethod = BracingMethodKey.Method6;
                    break;
                case TypeOfBraceMethod.Method8:
                    bracingMethod = BracingMethodKey.Method8;
                    break;
                default:
                    throw new Exception("You didn't specify Bracing Method");
                    
            }
            return new BracingMethod(bracingMethod);
        }
    }
}
