/*
 * Converts wall-line collections in both directions. Each line is translated one at a time through
 * the translator service and added in the same order, so all unit conversion and per-line logic
 * lives in the single-line translator.
 */
namespace bribeLio.DesignCalculator.WallBracing.EntityTranslators
{
    using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
    using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;


    public class WallLineCollectionTranslator : EntityMapperTranslator<BindableWallLineCollection, WallLineCollection>
    {
        /// <summary>
        /// Converts the background business entity to the service entity type.
        /// </summary>
        protected override WallLineCollection BusinessToService(IEntityTranslatorService service, BindableWallLineCollection value)
        {
            WallLineCollection wallLines = new WallLineCollection();

            foreach (BindableWallLine line in value)
            {
                // The service picks the translator for BindableWallLine to WallLine; an empty
                // input collection gives an empty result.
                WallLine wallLine = service.Translate<WallLine>(line);

                wallLines.Add(wallLine);
            }

            return wallLines;
        }
        /// <summary>
        /// Converts the service entity to the business entity type.
        /// </summary>
        protected override BindableWallLineCollection ServiceToBusiness(IEntityTranslatorService service, WallLineCollection value)
        {
            BindableWallLineCollection wallLines = new BindableWallLineCollection();

            foreach (WallLine line in value)
            {
                // Reverse direction, one line at a time, keeping the original order.
                BindableWallLine wallLine = service.Translate<BindableWallLine>(line);

                wallLines.Add(wallLine);
            }

            return wallLines;
        }
    }
}
