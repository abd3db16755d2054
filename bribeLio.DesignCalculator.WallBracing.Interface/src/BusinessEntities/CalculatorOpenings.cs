/*
 * Carries opening widths and distances as float arrays, together with a WallLineDimensions value
 * from the IRCWallBracingCalculator namespace. Nothing here ties the two arrays' lengths together
 * or converts from the double-based WallOpening.
 */
using IRCWallBracingCalculator;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class CalculatorOpenings
    {
        private float[] openingWidths;
        private float[] openingDistances;
        private IRCWallBracingCalculator.WallLineDimensions dimension;

        public float[] OpeningWidths
        {
            get { return openingWidths; }
            set { openingWidths = value; }
        }

        public float[] OpeningDistances
        {
            get { return openingDistances; }
            set { openingDistances = value; }
        }

        public IRCWallBracingCalculator.WallLineDimensions Dimension
        {
            get { return dimension; }
            set { dimension = value; }
        }
    }
}
