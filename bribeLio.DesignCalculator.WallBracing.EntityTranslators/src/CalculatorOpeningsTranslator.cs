/*
 * Translates between a wall-opening collection and the CalculatorOpenings form the IRC bracing
 * calculator takes, in both directions. Going out, the collection is first turned into its
 * bindable form through the translator service. Each opening's distance and length are then
 * converted from feet-and-inches to decimal inches and stored in two parallel float arrays. The
 * single dimension is taken from the first opening. Coming back, the arrays are walked by index,
 * each value is converted from decimal inches to internal units, and every opening gets the same
 * dimension. The unit service must be injected before either direction runs.
 */
namespace bribeLio.DesignCalculator.WallBracing.EntityTranslators
{
    using System;
    using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
    using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
    using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
    using Microsoft.Practices.CompositeUI;


    public class CalculatorOpeningsTranslator : EntityMapperTranslator<WallOpeningCollection, CalculatorOpenings>
    {
        // UnitOfMeasureService
        protected IUnitOfMeasureService uomService;

        #region Dependencies

        /// <summary>
        /// Sets a reference to the UnitOfMeasureService._
        /// </summary>
        [ServiceDependency]
        public IUnitOfMeasureService UomService
        {
            set { uomService = value; }
        }
        #endregion

        /// <summary>
        /// Maps the business entity to the service entity.
        /// </summary>
        protected override CalculatorOpenings BusinessToService(IEntityTranslatorService service, WallOpeningCollection value)
        {
            CalculatorOpenings openings = new CalculatorOpenings();

            // The translator service chooses the translator registered for this pair of types; the
            // bindable openings supply the feet-and-inches values the helpers below convert.
            BindableWallOpeningCollection bindableOpenings = service.Translate<BindableWallOpeningCollection>(value);
            // Both helpers walk the same collection in the same order, so index i in
            // OpeningDistances and OpeningWidths always describes the same opening.
            openings.OpeningDistances = getOpeningDistances(bindableOpenings);
            openings.OpeningWidths = getOpeningLengths(bindableOpenings);
            
            // Only the first opening's dimension is read, since CalculatorOpenings holds one
            // dimension for the whole set; an empty collection falls back to Running.
            if (bindableOpenings.Count > 0)
            {
                openings.Dimension = getOpeningDimension(bindableOpenings[0].Dimension);
            }
            else
            {
                // default
                openings.Dimension = IRCWallBracingCalculator.WallLineDimensions.Running;
            }

            return openings;
        }
        protected override WallOpeningCollection ServiceToBusiness(IEntityTranslatorService service, CalculatorOpenings value)
        {
            WallOpeningCollection wallOpenings = new WallOpeningCollection();

            // The loop is bounded by OpeningDistances and reads OpeningWidths at the same index,
            // so OpeningWidths must have at least as many entries.
            for (int i = 0; i < value.OpeningDistances.Length; i++)
            {
                WallOpening opening = new WallOpening();

                // Each float is formatted as text, converted from decimal inches to internal units
                // by the unit service, and parsed back to a double.
                opening.Distance = Convert.ToDouble(uomService.Convert(System.Convert.ToString(value.OpeningDistances[i]), UOM.DecimalInch, UOM.INTERNAL));
                opening.Length = Convert.ToDouble(uomService.Convert(System.Convert.ToString(value.OpeningWidths[i]), UOM.DecimalInch, UOM.INTERNAL));

                // Center maps to CenterOfOpenings; any other value, Running included, maps to
                // LeftToRight.
                if (value.Dimension == IRCWallBracingCalculator.WallLineDimensions.Center)
                {
                    opening.Dimension = new WallLineDimension(WallLineDimensionKey.CenterOfOpenings);
                }
                else
                {
                    opening.Dimension = new WallLineDimension(WallLineDimensionKey.LeftToRight);
                }

                wallOpenings.Add(opening);
            }

            return wallOpenings;
        }

        /// <summary>
        /// Returns one decimal-inch distance per opening, in collection order; an empty collection
        /// gives an empty array.
        /// </summary>
        protected float[] getOpeningDistances(BindableWallOpeningCollection bindableOpenings)
        {
            float[] distances = new float[bindableOpenings.Count];
            int i = 0;

            foreach (BindableWallOpening opening in bindableOpenings)
            {
                distances[i++] = Convert.ToSingle(uomService.Convert(opening.Distance, UOM.FeetInches, UOM.DecimalInch));
            }

            return distances;
        }

        /// <summary>
        /// Same conversion as the distances, applied to each opening's Length; the result fills
        /// OpeningWidths.
        /// </summary>
        protected float[] getOpeningLengths(BindableWallOpeningCollection bindableOpenings)
        {
            float[] lengths = new float[bindableOpenings.Count];
            int i = 0;

            foreach (BindableWallOpening opening in bindableOpenings)
            {
                lengths[i++] = Convert.ToSingle(uomService.Convert(opening.Length, UOM.FeetInches, UOM.DecimalInch));
            }

            return lengths;
        }


        /// <summary>
        /// Returns an IRC openings dimension based on the value of the wall dimension.
        /// </summary>
        /// <param name="wallLineDimension"></param>
        /// <returns></returns>
        protected IRCWallBracingCalculator.WallLineDimensions getOpeningDimension(WallLineDimension wallLineDimension)
        {
            // Every key other than CenterOfOpenings, for example LeftToRight, yields Running.
            if (wallLineDimension.Key == WallLineDimensionKey.CenterOfOpenings)
            {
                return IRCWallBracingCalculator.WallLineDimensions.Center;
            }
            else
            {
                return IRCWallBracingCalculator.WallLineDimensions.Running;
            }
        }
    }
}
