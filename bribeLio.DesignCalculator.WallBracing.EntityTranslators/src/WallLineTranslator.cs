/*
 * Converts a single wall line between its bindable form and its plain form. The bindable form
 * holds feet-and-inches text, yes/no choices and a height key, while the plain form holds
 * internal-unit numbers, booleans and a height as a double. Most fields are copied as they are.
 * Openings and height go through the translator service, length and maximum opening height through
 * the injected unit service, and the two yes/no fields through virtual helpers a subclass can
 * override. Both directions need the unit service set first and the translator service able to
 * handle openings and heights.
 */
namespace bribeLio.DesignCalculator.WallBracing.EntityTranslators
{
    using System;
    using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
    using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
    using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
    using Microsoft.Practices.CompositeUI;

    public class WallLineTranslator : EntityMapperTranslator<BindableWallLine, WallLine>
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
        /// Converts from the background business entity to the service entity type.
        /// </summary>
        protected override WallLine BusinessToService(IEntityTranslatorService service, BindableWallLine value)
        {
            WallLine wallLine = new WallLine();

            wallLine.AlternateBracing = value.AlternateBracing;
            wallLine.BuildingCode = value.BuildingCode;
            wallLine.ConditionSlashStory = value.ConditionSlashStory;

            // The translator service converts the openings collection with whatever translator is
            // registered for the bindable and plain opening collection types.
            wallLine.Openings = service.Translate<WallOpeningCollection>(value.Openings);
            wallLine.Dimension = value.Dimension;

            wallLine.Location = value.Location;
            wallLine.Name = value.Name;
            wallLine.SeismicWindDesignCategory = value.SeismicWindDesignCategory;

            wallLine.IsContinuouslySheathed = BusinessToService_IsContinuouslySheathed(value.IsContinuouslySheathed);
            wallLine.HasStoneSlashMasonryVeneer = BusinessToService_HasStoneSlashMasonryVeneer(value.HasStoneSlashMasonryVeneer);
            // The height key becomes a length in internal units through the height translator; for
            // example, TenFeet becomes ten feet.
            wallLine.Height = service.Translate<double>(value.Height);
            // Feet-and-inches text is converted to internal units by the unit service and parsed
            // to a double; MaxOpeningHeight below follows the same path.
            wallLine.Length = Convert.ToDouble(_UomService.Convert(value.Length, UOM.FeetInches, UOM.INTERNAL));
            wallLine.MaxOpeningHeight = Convert.ToDouble(_UomService.Convert(value.MaxOpeningHeight, UOM.FeetInches, UOM.INTERNAL));
            wallLine.Solutions = value.Solutions;
            wallLine.SelectedSolution = value.SelectedSolution;


            return wallLine;
        }
        /// <summary>
        /// Converts from the overwrite service entity to the overwrite business entity type.
        /// </summary>
        protected override BindableWallLine ServiceToBusiness(IEntityTranslatorService service, WallLine value)
        {
            BindableWallLine wallLine = new BindableWallLine();

            wallLine.AlternateBracing = value.AlternateBracing;
            wallLine.BuildingCode = value.BuildingCode;
            wallLine.ConditionSlashStory = value.ConditionSlashStory;

            wallLine.Openings = service.Translate<BindableWallOpeningCollection>(value.Openings);
            wallLine.Dimension = value.Dimension;

            wallLine.Location = value.Location;
            wallLine.Name = value.Name;
            wallLine.SeismicWindDesignCategory = value.SeismicWindDesignCategory;

            wallLine.IsContinuouslySheathed = ServiceToBusiness_IsContinuouslySheathed(value.IsContinuouslySheathed);
            wallLine.HasStoneSlashMasonryVeneer = ServiceToBusiness_HasStoneSlashMasonryVeneer(value.HasStoneSlashMasonryVeneer);
            // Translating back snaps the height to one of the five fixed heights within one inch,
            // or to eight feet otherwise, so a nonstandard height is not preserved.
            wallLine.Height = service.Translate<WallHeight>(value.Height);
            // The number is formatted with ToString, which uses the current culture, then
            // converted from internal units back to feet-and-inches text.
            wallLine.Length = _UomService.Convert(value.Length.ToString(), UOM.INTERNAL, UOM.FeetInches);
            wallLine.MaxOpeningHeight = _UomService.Convert(value.MaxOpeningHeight.ToString(), UOM.INTERNAL, UOM.FeetInches);
            wallLine.Solutions = value.Solutions;
            wallLine.SelectedSolution = value.SelectedSolution;


            return wallLine;
        }

        /// <summary>
        /// Only the Yes key gives true; every other key gives false.
        /// </summary>
        protected virtual bool BusinessToService_IsContinuouslySheathed(BooleanYesOrNo IsContinuouslySheathed)
        {
            return IsContinuouslySheathed.Key == BooleanYesOrNoKey.Yes;
        }
        protected virtual bool BusinessToService_HasStoneSlashMasonryVeneer(BooleanYesOrNo HasStoneSlashMasonryVeneer)
        {
            return HasStoneSlashMasonryVeneer.Key == BooleanYesOrNoKey.Yes;
        }
        /// <summary>
        /// True maps to Yes and false to No, with a new BooleanYesOrNo created on each call.
        /// </summary>
        protected virtual BooleanYesOrNo ServiceToBusiness_IsContinuouslySheathed(bool IsContinuouslySheathed)
        {
            return IsContinuouslySheathed ?
                new BooleanYesOrNo(BooleanYesOrNoKey.Yes) : new BooleanYesOrNo(BooleanYesOrNoKey.No);
        }
        /// <summary>
        /// Same mapping as for continuous sheathing; overriding one helper does not change the
        /// other.
        /// </summary>
        protected virtual BooleanYesOrNo ServiceToBusiness_HasStoneSlashMasonryVeneer(bool HasStoneSlashMasonryVeneer)
        {
            return HasStoneSlashMasonryVeneer ?
                new BooleanYesOrNo(BooleanYesOrNoKey.Yes) : new BooleanYesOrNo(BooleanYesOrNoKey.No);
        }
    }
}
