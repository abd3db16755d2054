/*
 * Copies a wall-bracing problem between its bindable and plain forms in both directions. Building
 * code, job and design category are assigned directly, while the wall lines are handed to the
 * translator service, which picks the collection translator registered for the target type.
 */
namespace bribeLio.DesignCalculator.WallBracing.EntityTranslators
{
    using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
    using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;


    public class WallBracingProblemTranslator : EntityMapperTranslator<BindableWallBracingProblem, WallBracingProblem>
    {

        /// <summary>
        /// Converts the BindableEntity to the Entity.
        /// </summary>
        protected override WallBracingProblem BusinessToService(IEntityTranslatorService service, BindableWallBracingProblem value)
        {
            WallBracingProblem wallBracingProblem = new WallBracingProblem();

            wallBracingProblem.BuildingCode = value.BuildingCode;
            wallBracingProblem.Job = value.Job;
            wallBracingProblem.SeismicWindDesignCategory = value.SeismicWindDesignCategory;

            // The wall lines go through the service so each line gets its units, height and
            // openings converted; a direct assignment would not fit the different collection
            // types.
            wallBracingProblem.WallLines = service.Translate<WallLineCollection>(value.WallLines);

            return wallBracingProblem;
        }
        protected override BindableWallBracingProblem ServiceToBusiness(IEntityTranslatorService service, WallBracingProblem value)
        {
            BindableWallBracingProblem wallBracingProblem = new BindableWallBracingProblem();

            wallBracingProblem.BuildingCode = value.BuildingCode;
            wallBracingProblem.Job = value.Job;
            wallBracingProblem.SeismicWindDesignCategory = value.SeismicWindDesignCategory;
            // The reverse direction converts the lines back into their bindable form in the same
            // way.
            wallBracingProblem.WallLines = service.Translate<BindableWallLineCollection>(value.WallLines);

            return wallBracingProblem;
        }
    }
}
