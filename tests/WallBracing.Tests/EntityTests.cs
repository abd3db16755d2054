using System;
using System.Linq;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using bribeLio.DesignCalculator.Infrastructure.Library;
using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;
using bribeLio.DesignCalculator.WallBracing;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using IRCWallBracingCalculator;
using Microsoft.Practices.CompositeUI;
using Xunit;
using WallLocation = bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallLocation;

namespace WallBracing.Tests
{
    public class EntityTests
    {
        private readonly WorkItem _module;
        private readonly IEntityTranslatorService _translator = new EntityTranslatorService();

        /// <summary>The module controller's own registration of its translators.</summary>
        public class TranslatorRegistration : ModuleController
        {
            public void Register() => RegisterEntityTranslators();
        }

        /// <summary>The services of the root work item and the translators, as the module registers them.</summary>
        public EntityTests()
        {
            WorkItem root = new WorkItem();
            root.Services.Add<IUnitOfMeasureService>(new UnitOfMeasureService());
            root.Services.Add(_translator);
            _module = root.WorkItems.AddNew<WorkItem>();
            _module.Items.AddNew<TranslatorRegistration>().Register();
        }

        private WallLine NewWallLine(WallLineDimensionKey dimension)
        {
            WallLine wall = new WallLine
            {
                Name = "North", Length = 9144, Height = 2743.2, MaxOpeningHeight = 2032,
                Location = new WallLocation(WallLocationKey.InteriorWall),
                ConditionSlashStory = new ConditionSlashStory(ConditionSlashStoryKey.TopOfTwoStory),
                AlternateBracing = new AlternateBracing(AlternateBracingKey.IRC_AlternateBracedWallPanels),
                IsContinuouslySheathed = true, HasStoneSlashMasonryVeneer = true,
                Dimension = new WallLineDimension(dimension),
                SeismicWindDesignCategory = new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.D1orWind_LT_110mph),
                BuildingCode = new BuildingCode(BuildingCodeKey.IRC_2006),
                Openings = new WallOpeningCollection(),
            };
            // openings start 60" and 192" from the wall start, 36" and 72" wide, in millimetres
            wall.Openings.Add(new WallOpening(1524, 914.4) { Dimension = wall.Dimension });
            wall.Openings.Add(new WallOpening(4876.8, 1828.8) { Dimension = wall.Dimension });
            return wall;
        }

        private static string Describe(WallLine w) =>
            string.Join("|", w.Name, w.Length, w.Height, w.MaxOpeningHeight, w.Location.Key, w.ConditionSlashStory.Key,
                w.AlternateBracing.Key, w.IsContinuouslySheathed, w.HasStoneSlashMasonryVeneer, w.Dimension.Key,
                w.SeismicWindDesignCategory.Key, string.Join(";", w.Openings.Cast<WallOpening>().Select(o => o.Distance + "/" + o.Length + "/" + o.Dimension.Key)));

        [Fact]
        public void ANewProblemAndWallLineCarryTheirDefaultsAndTexts()
        {
            WallBracingProblem problem = _module.Items.AddNew<WallBracingProblem>("Main Problem");
            WallLine wall = _module.Items.AddNew<WallLine>();

            Assert.Equal("C or Wind < 110 mph", problem.SeismicWindDesignCategory.Value);
            Assert.Equal("IRC 2006", problem.BuildingCode.Value);
            Assert.Equal("Wall Line", wall.Name);
            Assert.Equal(9144d, wall.Length);
            Assert.Equal(2438.4, wall.Height);
            Assert.Equal("One Story", wall.ConditionSlashStory.Value);
            Assert.Equal("Exterior Wall", wall.Location.Value);
            Assert.Equal("8'", new WallHeight(WallHeightKey.EightFeet).Value);
            Assert.Equal("Method 5 - Gypsum board (applied both faces)",
                new BracingMethod(BracingMethodKey.Method5) { Location = new WallLocation(WallLocationKey.InteriorWall) }.Value);
        }

        [Theory]
        [InlineData(WallLineDimensionKey.CenterOfOpenings, "6' 6\"", "12' 6\"")]
        [InlineData(WallLineDimensionKey.LeftToRight, "5' 0\"", "8' 0\"")]
        public void AWallLineGoesToBindableAndBackUnchanged(WallLineDimensionKey dimension, string firstDistance, string secondDistance)
        {
            WallLine wall = NewWallLine(dimension);

            BindableWallLine bindable = _translator.Translate<BindableWallLine>(wall);
            Assert.Equal("30' 0\"", bindable.Length);
            Assert.Equal(WallHeightKey.NineFeet, bindable.Height.Key);
            Assert.Equal(new[] { firstDistance, secondDistance }, bindable.Openings.Select(o => o.Distance));
            Assert.Equal(new[] { "3' 0\"", "6' 0\"" }, bindable.Openings.Select(o => o.Length));

            Assert.Equal(Describe(wall), Describe(_translator.Translate<WallLine>(bindable)));
        }

        [Fact]
        public void AWallLinesOpeningsBecomeTheEnginesInchesAndDimension()
        {
            CalculatorOpenings openings = _translator.Translate<CalculatorOpenings>(NewWallLine(WallLineDimensionKey.CenterOfOpenings).Openings);

            Assert.Equal(WallLineDimensions.Center, openings.Dimension);
            Assert.Equal(new[] { 36f, 72f }, openings.OpeningWidths);
            Assert.Equal(new[] { 78f, 150f }, openings.OpeningDistances);

            WallOpeningCollection back = _translator.Translate<WallOpeningCollection>(openings);
            Assert.Equal(new[] { 914.4, 1828.8 }, back.Cast<WallOpening>().Select(o => Math.Round(o.Length, 1)));
        }

        [Fact]
        public void AWholeProblemGoesToBindableAndBack()
        {
            WallBracingProblem problem = new WallBracingProblem(new Job("Ann", "House", "Ames", "Story", "IA"),
                new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.D1orWind_LT_110mph), new BuildingCode(BuildingCodeKey.IRC_2006), new WallLineCollection());
            problem.WallLines.Add(NewWallLine(WallLineDimensionKey.CenterOfOpenings));
            problem.WallLines.Add(NewWallLine(WallLineDimensionKey.LeftToRight));

            BindableWallBracingProblem bindable = _translator.Translate<BindableWallBracingProblem>(problem);
            WallBracingProblem back = _translator.Translate<WallBracingProblem>(bindable);

            Assert.Equal(2, bindable.WallLines.Count);
            Assert.Equal("Ames", back.Job.City);
            Assert.Equal(SeismicWindDesignCategoryKey.D1orWind_LT_110mph, back.SeismicWindDesignCategory.Key);
            Assert.Equal(problem.WallLines.Cast<WallLine>().Select(Describe), back.WallLines.Cast<WallLine>().Select(Describe));
        }

        [Fact]
        public void FeetTextWithFractionsIsReadAndWrittenByTheWallLineTranslator()
        {
            BindableWallLine bindable = _translator.Translate<BindableWallLine>(NewWallLine(WallLineDimensionKey.LeftToRight));
            bindable.Length = "30'6 1/2";

            WallLine wall = _translator.Translate<WallLine>(bindable);

            Assert.Equal(9309.1, wall.Length, 6);
            Assert.Equal("30' 6 1/2\"", _translator.Translate<BindableWallLine>(wall).Length);
        }

        [Fact]
        public void OpeningRowsWithNeitherDistanceNorWidthAreDropped()
        {
            BindableWallOpeningCollection rows = new BindableWallOpeningCollection();
            WallLineDimension dimension = new WallLineDimension(WallLineDimensionKey.LeftToRight);
            rows.Add(new BindableWallOpening { Distance = "5'", Length = "3'", Dimension = dimension });
            rows.Add(new BindableWallOpening { Distance = "", Length = null, Dimension = dimension });
            rows.Add(new BindableWallOpening { Distance = "2'", Length = null, Dimension = dimension });

            WallOpeningCollection openings = _translator.Translate<WallOpeningCollection>(rows);

            Assert.Equal(new[] { 1524d, 3048d }, openings.Cast<WallOpening>().Select(o => Math.Round(o.Distance, 4)));
            Assert.Equal(new[] { 914.4, 0d }, openings.Cast<WallOpening>().Select(o => o.Length));
        }

        [Fact]
        public void AChangedCategoryIsPushedToEveryWallLine()
        {
            BindableWallBracingProblem problem = new BindableWallBracingProblem();
            problem.WallLines.Add(new BindableWallLine());
            problem.WallLines.Add(new BindableWallLine());

            problem.SeismicWindDesignCategory = new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.D2orWind_LT_110mph);

            Assert.All(problem.WallLines, w => Assert.Equal(SeismicWindDesignCategoryKey.D2orWind_LT_110mph, w.SeismicWindDesignCategory.Key));
        }
    }
}
