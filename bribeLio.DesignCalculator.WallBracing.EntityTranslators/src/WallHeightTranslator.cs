/*
 * Maps the five fixed wall heights, eight to twelve feet, to a length in internal units and back.
 * Going out, the key selects a feet-only string that the unit service converts. Coming back, the
 * value is checked against each height in turn, within a one-inch window in internal units, and
 * the first match wins. A value outside every window falls back to eight feet, so heights off the
 * list do not survive a round trip. The unit service must be injected before either direction
 * runs.
 */
namespace bribeLio.DesignCalculator.WallBracing.EntityTranslators
{
    using System;
    using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
    using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
    using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
    using Microsoft.Practices.CompositeUI;


    public class WallHeightTranslator : EntityMapperTranslator<WallHeight, double>
    {
        private IUnitOfMeasureService _UomService;

        #region Dependencies

        /// <summary>
        /// Clients must call this property to inject <see cref="IUnitOfMeasureService"/>.
        /// </summary>
        [ServiceDependency]
        public IUnitOfMeasureService UomService
        {
            set { _UomService = value; }
        }
        #endregion

        /// <summary>
        /// Converts the BindableEntity to the Entity.
        /// </summary>
        protected override double BusinessToService(IEntityTranslatorService service, WallHeight value)
        {
            string specificHeight = string.Empty;

            switch (value.Key)
            {
                // Each key becomes a feet-only string such as "9'" in the FeetInches format the
                // unit service parses.
                case WallHeightKey.EightFeet:
                    specificHeight = "8'";
                    break;
                case WallHeightKey.NineFeet:
                    specificHeight = "9'";
                    break;
                case WallHeightKey.TenFeet:
                    specificHeight = "10'";
                    break;
                case WallHeightKey.ElevenFeet:
                    specificHeight = "11'";
                    break;
                case WallHeightKey.TwelveFeet:
                    specificHeight = "12'";
                    break;
            }

            return Convert.ToDouble(_UomService.Convert(specificHeight, UOM.FeetInches, UOM.INTERNAL));
        }
        protected override WallHeight ServiceToBusiness(IEntityTranslatorService service, double value)
        {
            double convertedHeight;
            // Allow for some tolerance in the passed value for translating.
            double tolerance = Convert.ToDouble(_UomService.Convert("1", UOM.DecimalInch, UOM.INTERNAL));

            convertedHeight = Convert.ToDouble(_UomService.Convert("8'", UOM.FeetInches, UOM.INTERNAL));
            // The window is inclusive on both ends: eight feet is 96 inches, so anything from 95
            // to 97 inches, in internal units, matches. Neighbouring heights are 12 inches apart,
            // so no two windows overlap.
            if (value <= (convertedHeight + tolerance) && value >= (convertedHeight - tolerance))
            {
                return new WallHeight(WallHeightKey.EightFeet);
            }
            convertedHeight = Convert.ToDouble(_UomService.Convert("9'", UOM.FeetInches, UOM.INTERNAL));
            if (value <= (convertedHeight + tolerance) && value >= (convertedHeight - tolerance))
            {
                return new WallHeight(WallHeightKey.NineFeet);
            }
            convertedHeight = Convert.ToDouble(_UomService.Convert("10'", UOM.FeetInches, UOM.INTERNAL));
            if (value <= (convertedHeight + tolerance) && value >= (convertedHeight - tolerance))
            {
                return new WallHeight(WallHeightKey.TenFeet);
            }
            convertedHeight = Convert.ToDouble(_UomService.Convert("11'", UOM.FeetInches, UOM.INTERNAL));
            if (value <= (convertedHeight + tolerance) && value >= (convertedHeight - tolerance))
            {
                return new WallHeight(WallHeightKey.ElevenFeet);
            }
            convertedHeight = Convert.ToDouble(_UomService.Convert("12'", UOM.FeetInches, UOM.INTERNAL));
            if (value <= (convertedHeight + tolerance) && value >= (convertedHeight - tolerance))
            {
                return new WallHeight(WallHeightKey.TwelveFeet);
            }

            // Fallback for anything outside all five windows: a height of 100 inches, for example,
            // comes back as EightFeet.
            return new WallHeight(WallHeightKey.EightFeet);
        }
    }
}
