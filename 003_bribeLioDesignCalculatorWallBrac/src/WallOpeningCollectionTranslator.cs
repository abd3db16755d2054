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
        private IUnitOfMeasureService _UomService;

        [ServiceDependency]
        public IUnitOfMeasureService UomService { set { _UomService = value; } }
        #endregion

        override protected WallOpeningCollection BusinessToService(IEntityTranslatorService service, BindableWallOpeningCollection value)
        {
            WallOpeningCollection WallOpeningCollection = new WallOpeningCollection();
            WallOpening lastWallOpening = null;

            foreach (BindableWallOpening BindableWallOpening in value)
                if (BothDistanceAndLengthAreNotNullOrNotEmpty(BindableWallOpening)) {

                    if (BindableWallOpening.Distance == null) BindableWallOpening.Distance = "0'";
                    if (BindableWallOpening.Length == null) BindableWallOpening.Length = "0'";

                    WallOpening WallOpening = new WallOpening();

                    WallOpening.Dimension = BindableWallOpening.Dimension;
                    WallOpening.Description = BindableWallOpening.Description;
                    WallOpening.Length = Convert.ToDouble(_UomService.Convert(BindableWallOpening.Length, UOM.FeetInches, UOM.INTERNAL));


                    WallOpening.Distance = getWallOpeningDistance(BindableWallOpening, WallOpening, lastWallOpening);

                    lastWallOpening = WallOpening;
                    WallOpeningCollection.Add(WallOpening);
                }
            
            return WallOpeningCollection;
        }

        override protected BindableWallOpeningCollection ServiceToBusiness(IEntityTranslatorService service, WallOpeningCollection value)
        {
            BindableWallOpeningCollection BindableWallOpeningCollection = new BindableWallOpeningCollection();
            WallOpening lastWallOpening = null;
            
            foreach (WallOpening WallOpening in value) 
            {
                BindableWallOpening BindableWallOpening = new BindableWallOpening();
                if (WallOpening.Dimension == null) WallOpening.Dimension = new WallLineDimension(WallLineDimensionKey.CenterOfOpenings);
                BindableWallOpening.Dimension = WallOpening.Dimension;
                BindableWallOpening.Description = WallOpening.Description;
                BindableWallOpening.Length = _UomService.Convert(WallOpening.Length.ToString(), UOM.INTERNAL, UOM.FeetInches);

                BindableWallOpening.Distance = getBindableWallOpeningDistance(WallOpening, lastWallOpening);

                lastWallOpening = WallOpening;
                BindableWallOpeningCollection.Add(BindableWallOpening);
            }

            return BindableWallOpeningCollection;
        }

        protected double getWallOpeningDistance(BindableWallOpening BindableWallOpening, WallOpening WallOpening, WallOpening lastWallOpening)
        {
            double wallOpeningDistance = Convert.ToDouble(_UomService.Convert(BindableWallOpening.Distance, UOM.FeetInches, UOM.INTERNAL));

            if (BindableWallOpening.Dimension.Key == WallLineDimensionKey.CenterOfOpenings) {
                if (lastWallOpening == null)
                {
                    wallOpeningDistance -= (WallOpening.Length / 2);
                }
                else
                {
                    wallOpeningDistance = wallOpeningDistance - (WallOpening.Length / 2) - (lastWallOpening.Length / 2);
                }
            }


            if (lastWallOpening != null) {
                wallOpeningDistance += lastWallOpening.Distance;
                wallOpeningDistance += lastWallOpening.Length;
            }


            return wallOpeningDistance;
        }

        protected string getBindableWallOpeningDistance(WallOpening WallOpening, WallOpening lastWallOpening)
        {
            double bindableWallOpeningDistance;
            if (WallOpening.Dimension.Key == WallLineDimensionKey.CenterOfOpenings)
            {
                bindableWallOpeningDistance = getBindableCenterOfOpeningDistance(lastWallOpening, WallOpening);
            }
            else {
                bindableWallOpeningDistance = getBindableRunningDistance(lastWallOpening, WallOpening);
            }

            string Wallopeningbinddistance= _UomService.Convert(bindableWallOpeningDistance.ToString(), UOM.INTERNAL, UOM.FeetInches);
            return Wallopeningbinddistance;
        }

        protected double getBindableRunningDistance(WallOpening lastWallOpening, WallOpening WallOpening)
        {
            double bindableWallOpeningDistance;
            if (lastWallOpening == null)
            {
                bindableWallOpeningDistance = WallOpening.Distance;
            }
            else
            {
                bindableWallOpeningDistance = WallOpening.Distance - lastWallOpening.Distance - lastWallOpening.Length;
            }

            return bindableWallOpeningDistance;
        }

        protected double getBindableCenterOfOpeningDistance(WallOpening lastWallOpening, WallOpening WallOpening)
        {
            double bindableWallOpeningDistance;
            if (lastWallOpening == null)
            {
                bindableWallOpeningDistance = WallOpening.Distance + (WallOpening.Length / 2);
            }
            else
            {
                double lastWallOpeningRoughCenter = lastWallOpening.Distance + (lastWallOpening.Length / 2);
                bindableWallOpeningDistance = WallOpening.Distance - lastWallOpeningRoughCenter + (WallOpening.Length / 2);
            }
            
            return bindableWallOpeningDistance;
        }

        protected static bool BothDistanceAndLengthAreNotNullOrNotEmpty(BindableWallOpening BindableWallOpening)
        {
            bool distanceNotEmptyOrNull = (BindableWallOpening.Distance != null && !BindableWallOpening.Distance.Equals(string.Empty));
            bool lengthNotEmptyOrNull = (BindableWallOpening.Length != null && !BindableWallOpening.Length.Equals(string.Empty));
            bool WallOpeningNotEmptyOrNull = distanceNotEmptyOrNull ? true : lengthNotEmptyOrNull;
            return WallOpeningNotEmptyOrNull;
        }

    }
}
