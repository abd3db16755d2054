/*
 * Translates wall openings between an editable form and a service form. In the editable form,
 * distance and length are feet-and-inches strings. In the service form, they are numbers in
 * internal units, and each distance is the opening's start position along the wall. Both
 * directions walk the collection in order and keep the previously translated opening, because an
 * entered distance is relative to it. Under the center-of-openings dimension an entered distance
 * runs center to center; otherwise it runs from the previous opening's end. All unit conversion
 * goes through the injected unit-of-measure service.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using Microsoft.Practices.CompositeUI;
using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;

namespace bribeLio.DesignCalculator.WallBracing.EntityTranslators
{
    public class WallOpeningCollectionTranslator : EntityMapperTranslator<BindableWallOpeningCollection, WallOpeningCollection>
    {
        #region Dependencies
        /// <summary>
        /// Assigned only through the injected UomService property; every translation calls it, so
        /// it must be set before either direction runs.
        /// </summary>
        private IUnitOfMeasureService _UomService;

        [ServiceDependency]
        public IUnitOfMeasureService UomService { set { _UomService = value; } }
        #endregion

        override protected WallOpeningCollection BusinessToService(IEntityTranslatorService service, BindableWallOpeningCollection value)
        {
            WallOpeningCollection wallOpenings = new WallOpeningCollection();
            // Previous kept opening, already in absolute internal units; rows skipped by the
            // filter do not replace it.
            WallOpening lastWallOpening = null;

            foreach (BindableWallOpening bindableOpening in value)
                if (DistanceOrLengthIsNotNullOrEmpty(bindableOpening)) {

                    // Only null is defaulted here, and the defaults are written back onto the
                    // caller's bindable opening.
                    if (bindableOpening.Distance == null) bindableOpening.Distance = "0'";
                    if (bindableOpening.Length == null) bindableOpening.Length = "0'";

                    WallOpening wallOpening = new WallOpening();

                    wallOpening.Dimension = bindableOpening.Dimension;
                    wallOpening.Description = bindableOpening.Description;
                    wallOpening.Length = Convert.ToDouble(_UomService.Convert(bindableOpening.Length, UOM.FeetInches, UOM.INTERNAL));


                    // Needs wallOpening.Length already set, since center distances subtract half
                    // of it.
                    wallOpening.Distance = getWallOpeningDistance(bindableOpening, wallOpening, lastWallOpening);

                    lastWallOpening = wallOpening;
                    wallOpenings.Add(wallOpening);
                }
            
            return wallOpenings;
        }

        override protected BindableWallOpeningCollection ServiceToBusiness(IEntityTranslatorService service, WallOpeningCollection value)
        {
            BindableWallOpeningCollection bindableOpenings = new BindableWallOpeningCollection();
            WallOpening lastWallOpening = null;
            
            foreach (WallOpening wallOpening in value) 
            {
                BindableWallOpening bindableOpening = new BindableWallOpening();
                // Writes a default dimension back onto the service opening, because
                // getBindableWallOpeningDistance reads Dimension.Key.
                if (wallOpening.Dimension == null) wallOpening.Dimension = new WallLineDimension(WallLineDimensionKey.CenterOfOpenings);
                bindableOpening.Dimension = wallOpening.Dimension;
                bindableOpening.Description = wallOpening.Description;
                bindableOpening.Length = _UomService.Convert(wallOpening.Length.ToString(), UOM.INTERNAL, UOM.FeetInches);

                bindableOpening.Distance = getBindableWallOpeningDistance(wallOpening, lastWallOpening);

                lastWallOpening = wallOpening;
                bindableOpenings.Add(bindableOpening);
            }

            return bindableOpenings;
        }

        /// <summary>
        /// Turns an entered relative distance into an absolute start position. Example: first
        /// opening, center dimension, entered 10, length 4, gives 10 - 2 = 8. The next opening,
        /// entered 12 center to center with length 2, gives an edge gap of 12 - 1 - 2 = 9, then 9 +
        /// 8 + 4 = 21.
        /// </summary>
        protected double getWallOpeningDistance(BindableWallOpening bindableOpening, WallOpening wallOpening, WallOpening lastWallOpening)
        {
            double wallOpeningDistance = Convert.ToDouble(_UomService.Convert(bindableOpening.Distance, UOM.FeetInches, UOM.INTERNAL));

            if (bindableOpening.Dimension.Key == WallLineDimensionKey.CenterOfOpenings) {
                if (lastWallOpening == null)
                {
                    wallOpeningDistance -= (wallOpening.Length / 2);
                }
                else
                {
                    wallOpeningDistance = wallOpeningDistance - (wallOpening.Length / 2) - (lastWallOpening.Length / 2);
                }
            }


            // Adds the previous opening's end so the stored distance is measured from the wall
            // start rather than from the previous opening.
            if (lastWallOpening != null) {
                wallOpeningDistance += lastWallOpening.Distance;
                wallOpeningDistance += lastWallOpening.Length;
            }


            return wallOpeningDistance;
        }

        /// <summary>
        /// Reverses getWallOpeningDistance, choosing the relative form by the opening's own
        /// dimension key and formatting the result as feet and inches.
        /// </summary>
        protected string getBindableWallOpeningDistance(WallOpening wallOpening, WallOpening lastWallOpening)
        {
            double bindableWallOpeningDistance;
            if (wallOpening.Dimension.Key == WallLineDimensionKey.CenterOfOpenings)
            {
                bindableWallOpeningDistance = getBindableCenterOfOpeningDistance(lastWallOpening, wallOpening);
            }
            else {
                bindableWallOpeningDistance = getBindableRunningDistance(lastWallOpening, wallOpening);
            }

            return _UomService.Convert(bindableWallOpeningDistance.ToString(), UOM.INTERNAL, UOM.FeetInches);
        }

        protected double getBindableRunningDistance(WallOpening lastWallOpening, WallOpening wallOpening)
        {
            double bindableWallOpeningDistance;
            if (lastWallOpening == null)
            {
                bindableWallOpeningDistance = wallOpening.Distance;
            }
            else
            {
                // Gap from the previous opening's end: with the previous opening at 8 and length
                // 4, a start of 21 gives 21 - 8 - 4 = 9.
                bindableWallOpeningDistance = wallOpening.Distance - lastWallOpening.Distance - lastWallOpening.Length;
            }

            return bindableWallOpeningDistance;
        }

        protected double getBindableCenterOfOpeningDistance(WallOpening lastWallOpening, WallOpening wallOpening)
        {
            double bindableWallOpeningDistance;
            if (lastWallOpening == null)
            {
                bindableWallOpeningDistance = wallOpening.Distance + (wallOpening.Length / 2);
            }
            else
            {
                double lastWallOpeningRoughCenter = lastWallOpening.Distance + (lastWallOpening.Length / 2);
                // Previous center is 8 + 2 = 10, so 21 - 10 + 1 = 12, matching the value entered
                // in getWallOpeningDistance.
                bindableWallOpeningDistance = wallOpening.Distance - lastWallOpeningRoughCenter + (wallOpening.Length / 2);
            }
            
            return bindableWallOpeningDistance;
        }

        /// <summary>
        /// A row counts if either distance or length has text; fully blank rows are dropped from
        /// the service collection.
        /// </summary>
        protected static bool DistanceOrLengthIsNotNullOrEmpty(BindableWallOpening bindableOpening)
        {
            bool distanceNotEmptyOrNull = (bindableOpening.Distance != null && !bindableOpening.Distance.Equals(string.Empty));
            bool lengthNotEmptyOrNull = (bindableOpening.Length != null && !bindableOpening.Length.Equals(string.Empty));
            return distanceNotEmptyOrNull || lengthNotEmptyOrNull;
        }

    }
}
