/*
 * Turns a wall line described in millimeters into calls to the IRC wall bracing calculator, and
 * turns the calculator's inch-based outputs back into bracing solutions. GetSolutions returns one
 * solution per method the calculator solves over the whole wall. GetMultipleSolutions starts from
 * those base solutions. For continuously sheathed walls it drops alternate panels one at a time;
 * otherwise it reruns the calculator over shifted start and end points for each method. Every
 * candidate must pass the same checks on end distance, spacing and minimum panel length, and must
 * differ from those already kept; the kept set is then sorted by solutionOrderer. The injected
 * unit service and entity translator are used for every conversion, so both must be set before any
 * call.
 */
using System;
using System.Collections.Generic;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Services;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using Microsoft.Practices.CompositeUI;
using ilBracingTypeKey = bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.BracingTypeKey;
using IRCWallBracingCalculator;
using System.Collections;
using System.Linq;
using ilSeverityKey = bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.SeverityKey;
using ilSolutionNote = bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallBracingSolutionNote;
using ilWallLocation = bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities.WallLocation;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Service
{
    /// <summary>
    /// Adapts the IRC wall bracing calculator to the wall bracing calculator service.
    /// </summary>
    public class IRCWallBracingCalculatorAdapter : IWallBracingCalculatorService
    {
        /// <summary>
        /// Converts between millimeters, inches, feet and feet-inch strings. Every length that
        /// crosses the calculator boundary goes through it, so it must be injected before any
        /// solution is requested.
        /// </summary>
        protected IUnitOfMeasureService _UOM_Service;
        /// <summary>
        /// Turns the wall's opening collection into the dimension, width and distance arrays that
        /// the calculator takes.
        /// </summary>
        protected IEntityTranslatorService translator;

        /// <summary>
        /// Set by the Composite UI Application Block when the adapter is built with its service
        /// dependencies. There is only a setter, so the service is read through the protected
        /// field.
        /// </summary>
        [ServiceDependency()]
        public IUnitOfMeasureService UOM_Service { set { _UOM_Service = value; } }

        [ServiceDependency()]
        public IEntityTranslatorService Translator { set { translator = value; } }

        #region IWallBracingCalculatorService Members

        /// <summary>
        /// Gets the solutions.
        /// </summary>
        /// <param name="wall">The wall.</param>
        /// <returns></returns>
        public WallBracingSolutionCollection GetSolutions(WallLine wall)
        {
            // Runs the calculator once over the whole wall, from 0 to the full length in inches.
            // It keeps every method the calculator solved, with no further filtering or sorting.
            return getBaseSolutions(wall);
        }

        /// <summary>
        /// Gets the solution where the wall line is longer then eight foot, 
        /// which would normally break the SWH/HPA Brace Method.
        /// </summary>
        /// <param name="wall">The wall.</param>
        /// <returns></returns>
        public WallBracingSolutionCollection GetMultipleSolutions(WallLine wall)
        {
            // The base run gives one solution per solved method and seeds both branches below.
            WallBracingSolutionCollection defaultMethodSolutionSet = getBaseSolutions(wall);
            // Wall length in inches; it is both the end of the default span and the value that end
            // points are matched against in GetSolutionsByMethod.
            double wallLength = Convert.ToDouble(_UOM_Service.Convert(wall.Length.ToString(), UOM.Millimeter, UOM.Inch));

            // Half the wall length in millimeters, like the panel lengths and wall length it is
            // compared with, passed on as the midpoint that bounds how far shifted start and end
            // points may move.
            double midPoint = wall.Length / 2;

            WallBracingSolutionCollection returnSolutionSet = new WallBracingSolutionCollection();
            WallBracingSolution defaultWallBracingSolution;
            BracingMethodKey key;

            // With continuous sheathing, a single method is carried forward and reduced. Otherwise
            // each method is explored separately by moving the span handed to the calculator.
            if (wall.IsContinuouslySheathed)
            {
                // Method3 is preferred; the SWH solution is the fallback when the calculator did
                // not solve Method3.
                defaultWallBracingSolution = defaultMethodSolutionSet.GetSolution(BracingMethodKey.Method3);
                if (defaultWallBracingSolution == null)
                {
                    defaultWallBracingSolution = defaultMethodSolutionSet.GetSolution(BracingMethodKey.AlternateBracingOnly);
                }
                returnSolutionSet.Add(defaultWallBracingSolution);

                // Adds every variant that survives removing alternate panels one or more at a
                // time, so the set holds the starting solution plus its reduced forms before
                // sorting.
                returnSolutionSet = removeUnnecessaryShearBraces(defaultWallBracingSolution, returnSolutionSet);
                returnSolutionSet.Sort(new solutionOrderer());
            }
            else // individual bracing
            {
                // SupportedMethods drives the loop, and each key is looked up in the same base
                // set, so every supported method is expected to have a solution there.
                foreach (BracingMethod method in defaultMethodSolutionSet.SupportedMethods)
                {
                    // A method whose base solution needs no panels is kept as it is, with its
                    // supplied percentage forced to 0%, and is not permuted. GetSolutionsByMethod
                    // and getShortestPanelLength need at least one panel.
                    if (defaultMethodSolutionSet.GetSolution(method.Key).BracedWallLine.Bracings.Count == 0)
                    {
                        WallBracingSolution noBracingsNeeded = defaultMethodSolutionSet.GetSolution(method.Key);
                        noBracingsNeeded.BracedWallSupplied = "0%";
                        returnSolutionSet.Add(noBracingsNeeded);
                    }
                    else
                    {
                        key = method.Key;
                        // Tries start points from 0 and end points up to the full length for this
                        // method. Only unique, valid solutions are added, already sorted by
                        // solutionOrderer.
                        returnSolutionSet.AddRange(GetSolutionsByMethod(wall, wallLength, defaultMethodSolutionSet, key, 00, midPoint));
                    }
                }
            }
            // Nothing survived validation in either branch, so the caller gets an
            // IRCProblemMessage with code 20 instead of an empty collection.
            if (returnSolutionSet.Count == 0)
            {
                throw new IRCWallBracingCalculator.IRCProblemMessage(20, "The wall layout provided is insufficient to meet IRC braced wall line requirements for the conditions specified. It is possible that revising the geometry to increase clear distances between openings may result in a passing condition.");
            }
            return returnSolutionSet;
        }

        /// <summary>
        /// The full-length run used by both public methods; the wall length is converted from
        /// millimeters to inches before the calculator sees it.
        /// </summary>
        protected WallBracingSolutionCollection getBaseSolutions(WallLine wall)
        {
            double defaultWallLength = Convert.ToDouble(_UOM_Service.Convert(wall.Length.ToString(), UOM.Millimeter, UOM.Inch));
            return getSolutions(wall, 0, defaultWallLength);
        }

        /// <summary>
        /// One calculator run over a given span, followed by mapping of its outputs.
        /// GetSolutionsByMethod calls this once per shifted start and end pair.
        /// </summary>
        protected WallBracingSolutionCollection getSolutions(WallLine wall, double startLocation, double wallLength)
        {
            IWallLineSolution solution = GetIWallLineSolution(wall, startLocation, wallLength);
            return GetSolutionSet(solution, wall);
        }

        /// <summary>
        /// Gets the IWallLineSolution.
        /// </summary>
        /// <param name="wall">The wall.</param>
        /// <param name="startLocation">The start location.</param>
        /// <param name="endLocation">The end location.</param>
        /// <returns></returns>
        protected IWallLineSolution GetIWallLineSolution(WallLine wall, double startLocation, double endLocation)
        {
            // Gets the calculator through getInstance, then maps every domain key to the
            // calculator's enums. The location, condition and seismic mappings throw on keys they
            // do not cover, so an incomplete wall fails here, before any calculation.
            ICalculator _calculator = Calculator.getInstance();
            SeismicDesignCateogryAndWindSpeed seismicWind = getSeismicWindDesignCategoryFromProblem(wall.SeismicWindDesignCategory);
            Condition2003 condition = getCondition(wall.ConditionSlashStory);
            BracingMethods bracingMethod = getBracing(wall.AlternateBracing);
            IRCWallBracingCalculator.WallLocation wallLocation = getLocation(wall.Location);
            // Length, height and maximum opening height are stored in millimeters and the
            // calculator takes inches, so all three are converted. The full wall length is passed
            // alongside startLocation and endLocation.
            double wallLength = Convert.ToDouble(_UOM_Service.Convert(wall.Length.ToString(), UOM.Millimeter, UOM.Inch));
            double wallHeightInInches = Convert.ToDouble(_UOM_Service.Convert(wall.Height.ToString(), UOM.Millimeter, UOM.Inch));
            double MaxOpeningInInches = Convert.ToDouble(_UOM_Service.Convert(wall.MaxOpeningHeight.ToString(), UOM.Millimeter, UOM.Inch));
            // The opening count comes from wall.Openings directly, while the three opening arrays
            // come from this translated copy.
            CalculatorOpenings calculatedOpenings = translator.Translate<CalculatorOpenings>(wall.Openings);

            // startLocation is narrowed to a single-precision value for the calculator, while
            // endLocation stays a double; both are in inches.
            return _calculator.Calculation(
                seismicWind
                , condition
                , bracingMethod
                , wallLocation
                , wallLength
                , wallHeightInInches
                , MaxOpeningInInches
                , wall.HasStoneSlashMasonryVeneer
                , wall.IsContinuouslySheathed
                , calculatedOpenings.Dimension
                , calculatedOpenings.OpeningWidths
                , calculatedOpenings.OpeningDistances
                , wall.Openings.Count
                , Convert.ToSingle(startLocation)
                , endLocation
           );
        }

        /// <summary>
        /// Gets the <type>WallBracingSolutionCollection</type> based on the solutions provided.
        /// </summary>
        /// <param name="calcSolution">The <type>WallLineSolution</type>.</param>
        /// <param name="wall">The wall.</param>
        /// <returns></returns>
        protected WallBracingSolutionCollection GetSolutionSet(IWallLineSolution calcSolution, WallLine wall)
        {
            // Builds one WallBracingSolution per calculator output that reports a solution.
            // Unsolved outputs are dropped, so the result can be empty.
            WallBracingSolutionCollection returnSolutions = new WallBracingSolutionCollection();

            foreach (IIRCWallBracingOutput output in calcSolution.IRCWallBracingOutputs)
            {
                if (output.SolutionFound)
                {
                    WallBracingSolution solution = new WallBracingSolution(wall);

                    // Method, required and supplied percentages, panel list and description are
                    // copied from the output. The percentages become strings such as 37%, or Not
                    // Applicable for NaN.
                    solution.Method = getMethod(output.MethodEnum, output.MethodLabel);
                    solution.BracedWallRequired = getPercentRequired(output.CalculatedPercentRequired);
                    solution.BracedWallSupplied = getPercentString(output.CalculatedPercentProvided);
                    solution.BracedWallLine.Bracings = getBracedWall(output, wall);
                    solution.BracingDescription = output.CalculationDescription;
                    // Each calculator warning becomes a solution note with Warning severity,
                    // keeping the calculator's message text.
                    foreach (IRCProblemMessage message in output.WarningMessages)
                    {
                        ilSolutionNote note = new ilSolutionNote();
                        note.Note = message.Message;
                        note.Severity = new Severity(ilSeverityKey.Warning);
                        solution.AdditionalNotes.Add(note);
                    }

                    returnSolutions.Add(solution);
                }
            }
            return returnSolutions;
        }

        /// <summary>
        /// Gets the solution set with alternate methods added.
        /// </summary>
        /// <param name="wall">The wall.</param>
        /// <param name="endLocation">The end location.</param>
        /// <param name="sampleSolutionSet">The sample solution set.</param>
        /// <param name="methodKey">The method key.</param>
        /// <param name="startLocation">The start location.</param>
        /// <param name="midPoint">The mid point.</param>
        /// <returns></returns>
        protected WallBracingSolutionCollection GetSolutionsByMethod(WallLine wall, double endLocation,
            WallBracingSolutionCollection sampleSolutionSet, BracingMethodKey methodKey, double startLocation,
            double midPoint)
        {
            // Collects candidates for one method only; each is checked against those already kept
            // before it is added.
            WallBracingSolutionCollection returnSolutionSet = new WallBracingSolutionCollection();
            WallBracingSolution defaultMethodSolution = sampleSolutionSet.GetSolution(methodKey);
            // The shortest panel of the base solution, converted to inches, sets how small a
            // shifted span may be. It indexes the first bracing, so the base solution must have at
            // least one.
            double defaultPanelLength = Convert.ToDouble(_UOM_Service.Convert(getShortestPanelLength(sampleSolutionSet.GetSolution(methodKey)).ToString(), UOM.Millimeter, UOM.Inch));

            // Both lists are in inches. Start points step up from startLocation and end points
            // step down from the wall end, each by the method's minimum panel length.
            List<double> startLocations = getStartLocations(startLocation, midPoint, defaultMethodSolution);
            List<double> endLocations = getEndLocations(endLocation, midPoint, defaultMethodSolution);

            foreach (double x in startLocations)
            {
                double start = x;
                // Every start is paired with every end, so three starts and two ends give six
                // spans to try.
                foreach (double y in endLocations)
                {
                    double end = y;
                    // The unshifted span is the base run itself, so its solution is reused rather
                    // than calling the calculator again.
                    if (start == startLocation && end == endLocation)
                    {
                        WallBracingSolution alternateSolution = sampleSolutionSet.GetSolution(methodKey);
                        if (solutionIsUniqueAndValid(returnSolutionSet, alternateSolution)) { returnSolutionSet.Add(alternateSolution); }
                    }
                    else
                    {
                        // A shifted span is only calculated when it holds at least two shortest
                        // panels. Example: with a 48 in shortest panel, start 48 and end 120 give
                        // 72 / 48 = 1.5 and are skipped; end 144 gives 2 and is calculated.
                        double wallLengthToPanelLengthRatio = (end - start) / defaultPanelLength;
                        if (wallLengthToPanelLengthRatio >= 2)
                        {
                            try
                            {
                                // A fresh calculator run over the shifted span. If that run did
                                // not solve this method and GetSolution yields null,
                                // solutionIsUniqueAndValid rejects it.
                                WallBracingSolution alternateSolution = this.getSolutions(wall, start, end).GetSolution(methodKey);
                                if (solutionIsUniqueAndValid(returnSolutionSet, alternateSolution)) { returnSolutionSet.Add(alternateSolution); }
                            }
                            catch (Exception)
                            {
                                // Any failure from the calculator or the mapping propagates to the
                                // caller unchanged and ends the whole permutation run.
                                throw;
                            }
                        }
                    }
                }
            }
            // Sorted with the same ordering used for continuously sheathed walls, so solutions
            // with the fewest alternate panels come first.
            returnSolutionSet.Sort(new IRCWallBracingCalculatorAdapter.solutionOrderer());
            return returnSolutionSet;
        }

        /// <summary>
        /// Gets the <type>BracingCollection</type> from the results of the extened <type>IRCWallBracingCalculator.IIRCWallBracingOutput</type>
        /// </summary>
        /// <param name="output">The output.</param>
        /// <param name="wall">The wall.</param>
        /// <returns></returns>
        protected BracingCollection getBracedWall(IIRCWallBracingOutput output, WallLine wall)
        {
            // The calculator returns alternate panels and standard panels in separate collections;
            // both are merged into one list here.
            IRCWallBracingCalculator.AlternateBracingPanels altPanels = output.AlternateWallBracingPanels;
            IRCWallBracingCalculator.IRCStandardBracingPanels stdPanels = output.StandardIRCBracingPanels;

            BracingCollection returnBracings = new BracingCollection();

            foreach (IRCWallBracingCalculator.IAlternateBracingPanel altBrace in altPanels)
            {
                Bracing bracedWall = new Bracing(wall.Height);
                // StartX and EndX are inch positions along the wall, while Distance and Length are
                // stored in millimeters, so both go through convertInchesToMillimeters. Example: StartX 24 and
                // EndX 40 give Distance 609.6 mm and Length 406.4 mm.
                bracedWall.Distance = convertInchesToMillimeters(altBrace.StartX);
                double length = (altBrace.EndX - altBrace.StartX);
                bracedWall.Length = convertInchesToMillimeters(length);
                // An alternate panel's type comes from its own bracing method and product label. A
                // standard panel's type comes from the output's method enum.
                bracedWall.BracingType = getBracedType(altBrace.BracingMethod, altBrace.ProductLabel);
                // Location and continuous sheathing are copied from the wall onto each panel's
                // type, because the minimum panel rules read them from there.
                bracedWall.BracingType.Location = wall.Location;
                bracedWall.BracingType.IsContinuouslySheathed = wall.IsContinuouslySheathed;
                returnBracings.Add(bracedWall);
            }

            foreach (IRCWallBracingCalculator.IIRCStandardBracingPanel stdBrace in stdPanels)
            {
                Bracing bracedWall = new Bracing(wall.Height);
                bracedWall.Distance = convertInchesToMillimeters(stdBrace.StartX);
                double length = (stdBrace.EndX - stdBrace.StartX);
                bracedWall.Length = convertInchesToMillimeters(length);
                bracedWall.BracingType = getBracedType(output.MethodEnum);
                bracedWall.BracingType.Location = wall.Location;
                bracedWall.BracingType.IsContinuouslySheathed = wall.IsContinuouslySheathed;

                returnBracings.Add(bracedWall);
            }

            // Sorting by Distance makes index 0 the leftmost panel and the last index the
            // rightmost. The end-distance check, the spacing check and the total-distance comparer
            // all rely on this order.
            returnBracings.Sort(new braceDistanceComparer());
            return returnBracings;
        }

        /// <summary>
        /// Gets the percent string.
        /// </summary>
        /// <param name="percentage">The percentage.</param>
        /// <returns></returns>
        protected string getPercentString(double percentage)
        {
            // NaN from the calculator means no percentage applies. Otherwise, adding 0.005 before
            // scaling and truncating rounds to the nearest whole percent: 0.3751 gives 38.01 and
            // so 38%, while 0.3749 gives 37.99 and so 37%.
            if (Double.IsNaN(percentage)) { return "Not Applicable"; }
            return ((int)((percentage + 0.005) * 100)).ToString() + "%";
        }

        /// <summary>
        /// Gets the type of the braced.
        /// </summary>
        /// <param name="typeOfBraceMethod">Type of the brace method.</param>
        /// <returns></returns>
        protected BracingType getBracedType(IRCWallBracingCalculator.TypeOfBraceMethod typeOfBraceMethod)
        {
            // Method1 to Method7 map by name; any other value, Method8 included, falls through to
            // Method8.
            switch (typeOfBraceMethod)
            {
                case TypeOfBraceMethod.Method1:
                    return new BracingType(ilBracingTypeKey.Method1);
                case TypeOfBraceMethod.Method2:
                    return new BracingType(ilBracingTypeKey.Method2);
                case TypeOfBraceMethod.Method3:
                    return new BracingType(ilBracingTypeKey.Method3);
                case TypeOfBraceMethod.Method4:
                    return new BracingType(ilBracingTypeKey.Method4);
                case TypeOfBraceMethod.Method5:
                    return new BracingType(ilBracingTypeKey.Method5);
                case TypeOfBraceMethod.Method6:
                    return new BracingType(ilBracingTypeKey.Method6);
                case TypeOfBraceMethod.Method7:
                    return new BracingType(ilBracingTypeKey.Method7);
            }
            return new BracingType(ilBracingTypeKey.Method8);
        }

        protected double convertInchesToMillimeters(double inchLength)
        {
            // Takes a value in inches and returns millimeters, passing it through the unit service
            // as a string. Every calculator coordinate comes back through here.
            return Convert.ToDouble(_UOM_Service.Convert(inchLength.ToString(), UOM.Inch, UOM.Millimeter));
        }

        /// <summary>
        /// Gets the type of the braced.
        /// </summary>
        /// <param name="bracingMethod">The bracing method.</param>
        /// <param name="productLabel">The product label.</param>
        /// <returns></returns>
        protected BracingType getBracedType(IRCWallBracingCalculator.BracingMethods bracingMethod, string productLabel)
        {
            // The first matching size in the label wins. For the shear brace, a label containing
            // 12x gives ISB12 and any other gives ISB18; for the shear panel, 16x is checked, then
            // 18x, with ISP24 as the default.
            if (bracingMethod == BracingMethods.bribeLioShearBrace)
            {
                if (productLabel.Contains("12x")) { return new BracingType(ilBracingTypeKey.ISB12); }
                else { return new BracingType(ilBracingTypeKey.ISB18); }
            }
            else if (bracingMethod == BracingMethods.bribeLioShearPanel)
            {
                if (productLabel.Contains("16x")) { return new BracingType(ilBracingTypeKey.ISP16); }
                else if (productLabel.Contains("18x")) { return new BracingType(ilBracingTypeKey.ISP18); }
                else { return new BracingType(ilBracingTypeKey.ISP24); }
            }
            else
            {
                // Every other method is read as an IRC alternate panel. The label is checked for
                // 28x, 32x and 38x in that order, with IRC42 as the default.
                if (productLabel.Contains("28x")) { return new BracingType(ilBracingTypeKey.IRC28); }
                else if (productLabel.Contains("32x")) { return new BracingType(ilBracingTypeKey.IRC32); }
                else if (productLabel.Contains("38x")) { return new BracingType(ilBracingTypeKey.IRC38); }
                else { return new BracingType(ilBracingTypeKey.IRC42); }
            }
        }

        /// <summary>
        /// Gets the method of bracing.
        /// </summary>
        /// <param name="typeOfBraceMethod">Type of the brace method.</param>
        /// <returns></returns>
        protected BracingMethod getMethod(IRCWallBracingCalculator.TypeOfBraceMethod typeOfBraceMethod, string methodLabel)
        {
            // This exact label takes priority over the enum and always yields AlternateBracingOnly;
            // an enum value outside Method1 to Method8 also yields AlternateBracingOnly.
            if (methodLabel.Equals("Alternate bracing only")) { return new BracingMethod(BracingMethodKey.AlternateBracingOnly); }
            else
            {
                switch (typeOfBraceMethod)
                {
                    case TypeOfBraceMethod.Method1:
                        return new BracingMethod(BracingMethodKey.Method1);
                    case TypeOfBraceMethod.Method2:
                        return new BracingMethod(BracingMethodKey.Method2);
                    case TypeOfBraceMethod.Method3:
                        return new BracingMethod(BracingMethodKey.Method3);
                    case TypeOfBraceMethod.Method4:
                        return new BracingMethod(BracingMethodKey.Method4);
                    case TypeOfBraceMethod.Method5:
                        return new BracingMethod(BracingMethodKey.Method5);
                    case TypeOfBraceMethod.Method6:
                        return new BracingMethod(BracingMethodKey.Method6);
                    case TypeOfBraceMethod.Method7:
                        return new BracingMethod(BracingMethodKey.Method7);
                    case TypeOfBraceMethod.Method8:
                        return new BracingMethod(BracingMethodKey.Method8);
                }
            }
            return new BracingMethod(BracingMethodKey.AlternateBracingOnly);
        }

        /// <summary>
        /// Coverts the millimeter to rounded up inch.
        /// </summary>
        /// <param name="length">The length.</param>
        /// <returns></returns>
        protected int convertMillimeterToRoundedUpInch(double length)
        {
            // Math.Ceiling rounds any fraction up: 1000 mm is about 39.37 in and gives 40.
            return (int)Math.Ceiling(Convert.ToDouble(_UOM_Service.Convert(length.ToString(),
                UOM.Millimeter, UOM.Inch)));
        }

        /// <summary>
        /// Gets the locaction.
        /// </summary>
        /// <param name="wallLocation">The wall location.</param>
        /// <returns></returns>
        protected IRCWallBracingCalculator.WallLocation getLocation(ilWallLocation wallLocation)
        {
            // Only interior brace walls and exterior walls are accepted; any other key throws
            // before the calculator runs.
            switch (wallLocation.Key)
            {
                case WallLocationKey.InteriorWall:
                    return IRCWallBracingCalculator.WallLocation.Interior;
                case WallLocationKey.ExteriorWall:
                    return IRCWallBracingCalculator.WallLocation.Exterior;
                default:
                    throw new Exception("You didn't specify your Wall Location");
            }
        }

        /// <summary>
        /// Gets the bracing.
        /// </summary>
        /// <param name="bracing">The bracing.</param>
        /// <returns></returns>
        protected IRCWallBracingCalculator.BracingMethods getBracing(AlternateBracing bracing)
        {
            // Each key maps to the calculator's option of the same meaning; None to None.
            switch (bracing.Key)
            {
                case AlternateBracingKey.bribeLioShearBrace:
                    return IRCWallBracingCalculator.BracingMethods.bribeLioShearBrace;
                case AlternateBracingKey.IRC_AlternateBracedWallPanels:
                    return IRCWallBracingCalculator.BracingMethods.IRCAlternateBraceWallPanels;
                default:
                    return IRCWallBracingCalculator.BracingMethods.None;
            }
        }

        /// <summary>
        /// Gets the condition.
        /// </summary>
        /// <param name="conditionStory">The condition story.</param>
        /// <returns></returns>
        protected IRCWallBracingCalculator.Condition2003 getCondition(ConditionSlashStory conditionStory)
        {
            // Each supported story condition maps by name; an unlisted key falls out of the switch
            // and throws.
            switch (conditionStory.Key)
            {
                case ConditionSlashStoryKey.OneStory:
                    return IRCWallBracingCalculator.Condition2003.OneStory;
                case ConditionSlashStoryKey.TopOfTwoStory:
                    return IRCWallBracingCalculator.Condition2003.TopOfTwoStory;
                case ConditionSlashStoryKey.TopOfThreeStory:
                    return IRCWallBracingCalculator.Condition2003.TopOfThreeStory;
                case ConditionSlashStoryKey.FirstStoryOfTwoStroy:
                    return IRCWallBracingCalculator.Condition2003.FirstStoryOfTwoStory;
                case ConditionSlashStoryKey.SecondStoryOfThreeStory:
                    return IRCWallBracingCalculator.Condition2003.SecondStoryOfThreeStory;
                case ConditionSlashStoryKey.FirstStoryOfThreeStory:
                    return IRCWallBracingCalculator.Condition2003.FirstStoryOfThreeStory;
                case ConditionSlashStoryKey.CrippleWalls:
                    return IRCWallBracingCalculator.Condition2003.CrippleWalls;
            }
            throw new Exception("You didn't specify your Condition");
        }

        /// <summary>
        /// Gets the seismic wind design category from problem.
        /// </summary>
        /// <param name="category">The category.</param>
        /// <returns></returns>
        protected IRCWallBracingCalculator.SeismicDesignCateogryAndWindSpeed
            getSeismicWindDesignCategoryFromProblem(SeismicWindDesignCategory category)
        {
            // Five categories are mapped; any other key falls out of the switch and throws.
            switch (category.Key)
            {
                case SeismicWindDesignCategoryKey.AandBorWind_LT_100mph:
                    return IRCWallBracingCalculator.SeismicDesignCateogryAndWindSpeed.AandBorWind100mph;
                case SeismicWindDesignCategoryKey.CorWind_LT_110mph:
                    return IRCWallBracingCalculator.SeismicDesignCateogryAndWindSpeed.CorWind110mph;
                case SeismicWindDesignCategoryKey.D0orWind_LT_110mph:
                    return IRCWallBracingCalculator.SeismicDesignCateogryAndWindSpeed.D0orWind110mph;
                case SeismicWindDesignCategoryKey.D1orWind_LT_110mph:
                    return IRCWallBracingCalculator.SeismicDesignCateogryAndWindSpeed.D1orWind110mph;
                case SeismicWindDesignCategoryKey.D2orWind_LT_110mph:
                    return IRCWallBracingCalculator.SeismicDesignCateogryAndWindSpeed.D2orWind110mph;
            }
            throw new Exception("You didn't specify your Seismic Wind Cateogry");
        }

        /// <summary>
        /// Gets the percent required.
        /// </summary>
        /// <param name="percent">The percent.</param>
        /// <returns></returns>
        protected string getPercentRequired(double percent)
        {
            // Same rounding as getPercentString; removeUnnecessaryShearBraces also uses it to write
            // a supplied percentage.
            if (Double.IsNaN(percent)) { return "Not Applicable"; }
            return ((int)((percent + 0.005) * 100)).ToString() + "%";
        }

        /// <summary>
        /// Solutions the is unique and valid.
        /// </summary>
        /// <param name="returnSolutionSet">The retrun solution set.</param>
        /// <param name="methodSolution">The method solution.</param>
        /// <returns></returns>
        protected bool solutionIsUniqueAndValid(WallBracingSolutionCollection returnSolutionSet, WallBracingSolution methodSolution)
        {
            // Uniqueness is checked first, so a null solution returns false before solutionIsValid
            // can touch it.
            return (this.SolutionIsUnique(methodSolution, returnSolutionSet) && this.solutionIsValid(methodSolution));
        }

        /// <summary>
        /// Determines whether the solution is not yet in the solution set.
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <returns></returns>
        protected bool SolutionIsUnique(WallBracingSolution solution, WallBracingSolutionCollection returnSolutionSet)
        {
            // A duplicate needs the same method key and panel collections that
            // BracingCollection.Equals considers equal. The same panels under another method still
            // count as unique.
            if (solution == null) { return false; }
            foreach (WallBracingSolution keptSolution in returnSolutionSet)
            {
                if (keptSolution.Method.Key == solution.Method.Key)
                {
                    if (keptSolution.BracedWallLine.Bracings.Equals(solution.BracedWallLine.Bracings)) { return false; }
                }
            }
            return true;
        }

        /// <summary>
        /// Determines whether [is solution valid] [the specified solution].
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <returns>
        /// 	<c>true</c> if [is solution valid] [the specified solution]; otherwise, <c>false</c>.
        /// </returns>
        protected bool solutionIsValid(WallBracingSolution solution)
        {
            // An empty panel list is rejected first, because the end-distance check reads the
            // first and last panels.
            if (solution.BracedWallLine.Bracings.Count == 0) { return false; }
            
            // The three rules short-circuit in this order: end distances, spacing between panels,
            // then minimum panel lengths.
            return (BracingsDoNotExceedMaxDistanceFromEndOfWall(solution)) 
                && BracingsDoNotExceedMaxDistanceFromEachOther(solution) 
                && BracingsMeetMinimumPanelLength(solution);
        }

        /// <summary>
        /// Bracingses the meet minimum panel length.
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <returns></returns>
        protected bool BracingsMeetMinimumPanelLength(WallBracingSolution solution)
        {
            // Each panel must be at least the minimum for its type. A minimum of -1, used where
            // the table has no value, never exceeds a length, so such panels pass.
            foreach (Bracing brace in solution.BracedWallLine.Bracings)
            {
                double minPanel = GetBracingMinimumPanel(solution, brace);
                if (minPanel > brace.Length) { return false; }
            }
            return true;
        }

        /// <summary>
        /// Bracingses the do not exceed max distance from each other.
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <returns></returns>
        protected bool BracingsDoNotExceedMaxDistanceFromEachOther(WallBracingSolution solution)
        {

            // 25 feet, given as a feet-inch string and converted to millimeters (7620 mm); panel
            // distances and lengths are compared in millimeters.
            double maxDistanceBetweenBracings = Convert.ToDouble(_UOM_Service.Convert("25'",
            UOM.FeetInches, UOM.Millimeter));

            Bracing lastBrace = null;
            double lastPanelLength = 0;

            foreach (Bracing brace in solution.BracedWallLine.Bracings)
            {
                double minPanel = GetBracingMinimumPanel(solution, brace);

                if (lastBrace != null)
                {
                    // Spacing runs from the previous panel's end, pulled back by half that panel's
                    // minimum length, to the current panel's midpoint. Example: a previous panel
                    // at 0 with length and minimum 1219.2 gives 609.6; a current panel at 7000
                    // with length 1219.2 has midpoint 7609.6; the 7000 gap passes against 7620.
                    double lastBraceEnd = ((lastBrace.Distance) + lastBrace.Length) - (lastPanelLength / 2);
                    double currentBraceMid = (brace.Distance) + (brace.Length / 2);
                    double distanceBetweenBracings = currentBraceMid - lastBraceEnd;
                    // Rounding to five decimals means a gap that differs from the limit only by
                    // floating-point error from the unit conversions does not fail.
                    if (Math.Round(distanceBetweenBracings, 5) > maxDistanceBetweenBracings) { return false; }
                }
                // When the list is in Distance order, as getBracedWall leaves it, lastBrace is the
                // neighbor to the left of the next panel.
                lastBrace = brace;
                lastPanelLength = minPanel;
            }
            return true;
        }

        /// <summary>
        /// Bracingses the do not exceed max distance from end of wall.
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <returns></returns>
        protected bool BracingsDoNotExceedMaxDistanceFromEndOfWall(WallBracingSolution solution)
        {
            // The limit depends on seismic category, wall location and method, as worked out in
            // getMaxDistanceFromEndOfWall.
            double maxDistanceFromWallEnd = getMaxDistanceFromEndOfWall(solution);
            Bracing leftSideBrace = solution.BracedWallLine.Bracings[0];
            // The left gap is the first panel's distance from the wall start; the right gap is the
            // wall length minus the far edge of the last panel. Example: on a 6096 mm wall, a last
            // panel at 4000 that is 1219.2 long leaves 876.8 mm on the right.
            double leftSideDistance = Math.Round(leftSideBrace.Distance, 5);
            Bracing rightSideBrace = solution.BracedWallLine.Bracings[solution.BracedWallLine.Bracings.Count - 1];
            double rightSideDistance = Math.Round(
                solution.BracedWallLine.Length - (rightSideBrace.Distance + rightSideBrace.Length), 5);

            // A gap above the limit on either side fails. With a limit of 0, any gap at all fails,
            // so panels must touch both ends.
            if (leftSideDistance > maxDistanceFromWallEnd || rightSideDistance > maxDistanceFromWallEnd) { return false; } 

            return true;
        }

        /// <summary>
        /// Gets the max distance from end of wall.
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <returns></returns>
        protected double getMaxDistanceFromEndOfWall(WallBracingSolution solution)
        {
            // 150 inches is the default limit, 3810 mm after conversion.
            double maxDistanceFromEndOfWall = 150;
            // Only a non-exterior wall in D0, D1 or D2 gets a tighter limit: Method3 and SWH get
            // 96 inches (2438.4 mm), and every other method gets 0.
            if (SeismicCategoryIsInD(solution.BracedWallLine.SeismicWindDesignCategory)
                && (solution.BracedWallLine.Location.Key != WallLocationKey.ExteriorWall))
            {
                if (solution.Method.Key == BracingMethodKey.Method3
                    || solution.Method.Key == BracingMethodKey.AlternateBracingOnly) { maxDistanceFromEndOfWall = 96; }
                else { maxDistanceFromEndOfWall = 0; }
            }
            return Convert.ToDouble(_UOM_Service.Convert(maxDistanceFromEndOfWall.ToString(), UOM.Inch,   UOM.Millimeter));
        }

        /// <summary>
        /// Seismics the cetegory is in D.
        /// </summary>
        /// <param name="seismicWindDesignCategory">The seismic wind design category.</param>
        /// <returns></returns>
        protected bool SeismicCategoryIsInD(SeismicWindDesignCategory seismicWindDesignCategory)
        {
            // True for D0, D1 and D2 only; the low-wind and high-wind categories give false.
            return (seismicWindDesignCategory.Key == SeismicWindDesignCategoryKey.D0orWind_LT_110mph
                         || seismicWindDesignCategory.Key == SeismicWindDesignCategoryKey.D1orWind_LT_110mph
                         || seismicWindDesignCategory.Key == SeismicWindDesignCategoryKey.D2orWind_LT_110mph);
        }

        /// <summary>
        /// Gets the bracing minimum panel.
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <param name="bracing">The bracing.</param>
        /// <returns></returns>
        protected double GetBracingMinimumPanel(WallBracingSolution solution, Bracing bracing)
        {
            double minPanelLength;
            // Alternate panels use the product table keyed by type, story and category. Standard
            // panels use the rules for the solution's method, location, sheathing and opening
            // height.
            if (bracing.BracingType.IsAlternateBracing)
            {
                minPanelLength = getMinimumAlternatePanelLength(bracing.BracingType, solution.BracedWallLine.ConditionSlashStory,
                    solution.BracedWallLine.SeismicWindDesignCategory, solution.BracedWallLine.Height);
            }
            else
            {
                minPanelLength = getMinimumStandardPanelLength(solution.Method, solution.BracedWallLine.Location,
                    solution.BracedWallLine.IsContinuouslySheathed,
                    solution.BracedWallLine.Height, solution.BracedWallLine.MaxOpeningHeight);
            }
            return minPanelLength;
        }

        /// <summary>
        /// Gets the minimum alternate panel length.
        /// </summary>
        /// <param name="type">The type.</param>
        /// <param name="story">The story.</param>
        /// <param name="category">The category.</param>
        /// <param name="wallHeight">Height of the wall.</param>
        /// <returns></returns>
        protected double getMinimumAlternatePanelLength(BracingType type,
            ConditionSlashStory story, SeismicWindDesignCategory category, double wallHeight)
        {
            double minimumLength;
            // Height in whole feet selects the table row; only 8 to 12 feet have entries, and
            // every other height gets -1.
            int height = Convert.ToInt32(_UOM_Service.Convert(wallHeight.ToString(), UOM.Millimeter, UOM.Feet));
            // isShearBrace covers both SWH sizes, and every other alternate type falls into the GB rows.
            // isCategoryD is true for D0, D1 and D2.
            bool isShearBrace = (type.Key == ilBracingTypeKey.ISB12 || type.Key == ilBracingTypeKey.ISB18);
            bool isCategoryD = (category.Key == SeismicWindDesignCategoryKey.D0orWind_LT_110mph
                                || category.Key == SeismicWindDesignCategoryKey.D1orWind_LT_110mph
                                || category.Key == SeismicWindDesignCategoryKey.D2orWind_LT_110mph);

            // These two story conditions have no entry at any height and get -1.
            if (story.Key == ConditionSlashStoryKey.TopOfThreeStory || story.Key == ConditionSlashStoryKey.CrippleWalls)
            {
                minimumLength = -1;
            }
            else
            {
                // Values in inches: SWH is 12 at 8 and 9 ft, or 18 for two and two_over_two, and
                // 18 from 10 to 12 ft. GB needs story one or two_over_one and is 28, or 32 in D,
                // at 8 ft; 32 at 9 and 10 ft; 38 and 42 at 11 and 12 ft outside D; and -1
                // otherwise.
                switch (height)
                {
                    case 8:
                        if (isShearBrace)
                        {
                            if (story.Key == ConditionSlashStoryKey.TopOfTwoStory
                                || story.Key == ConditionSlashStoryKey.FirstStoryOfThreeStory) { minimumLength = 18; }
                            else { minimumLength = 12; }
                        }
                        else if (story.Key == ConditionSlashStoryKey.OneStory
                            || story.Key == ConditionSlashStoryKey.FirstStoryOfTwoStroy)
                        {
                            if (isCategoryD) { minimumLength = 32; }
                            else { minimumLength = 28; }

                        }
                        else { minimumLength = -1; }
                        break;
                    case 9:
                        if (isShearBrace)
                        {
                            if (story.Key == ConditionSlashStoryKey.TopOfTwoStory
                                || story.Key == ConditionSlashStoryKey.FirstStoryOfThreeStory) { minimumLength = 18; }
                            else { minimumLength = 12; }
                        }
                        else if (story.Key == ConditionSlashStoryKey.OneStory
                            || story.Key == ConditionSlashStoryKey.FirstStoryOfTwoStroy)
                        {
                            minimumLength = 32;
                        }
                        else { minimumLength = -1; }
                        break;
                    case 10:
                        if (isShearBrace) { minimumLength = 18; }
                        else if (story.Key == ConditionSlashStoryKey.OneStory
                            || story.Key == ConditionSlashStoryKey.FirstStoryOfTwoStroy)
                        {
                            minimumLength = 32;
                        }
                        else { minimumLength = -1; }
                        break;
                    case 11:
                        if (isShearBrace) { minimumLength = 18; }
                        else if (story.Key == ConditionSlashStoryKey.OneStory
                            || story.Key == ConditionSlashStoryKey.FirstStoryOfTwoStroy)
                        {
                            if (isCategoryD) { minimumLength = -1; }
                            else { minimumLength = 38; }
                        }
                        else { minimumLength = -1; }
                        break;
                    case 12:
                        if (isShearBrace) { minimumLength = 18; }
                        else if (story.Key == ConditionSlashStoryKey.OneStory
                            || story.Key == ConditionSlashStoryKey.FirstStoryOfTwoStroy)
                        {
                            if (isCategoryD) { minimumLength = -1; }
                            else { minimumLength = 42; }
                        }
                        else { minimumLength = -1; }
                        break;
                    default:
                        minimumLength = -1;
                        break;
                }
            }

            // Only real table values are converted to millimeters; -1 is returned unconverted as
            // the no-value marker. Example: a 9 ft SWH panel on a two-story wall gives 18 in,
            // which is 457.2 mm.
            if (minimumLength > 0)
            {
                minimumLength = Convert.ToDouble(_UOM_Service.Convert(minimumLength.ToString(), UOM.Inch, UOM.Millimeter));
            }

            return minimumLength;
        }

        protected double getMinimumStandardPanelLength(BracingMethod method, ilWallLocation location,
            bool isContinuouslySheathed, double wallHeight, double maxOpeningHeight)
        {
            double minimumLength;

            // Checked in order: GB Method5 on an interior brace wall needs 8 ft, Method1 is scaled
            // from wall height, continuous sheathing uses the opening-height rules, and everything
            // else needs 4 ft. All results are in millimeters.
            if (location.Key == WallLocationKey.InteriorWall
                && method.Key == BracingMethodKey.Method5)//gb interior walls
            {
                minimumLength = Convert.ToDouble(_UOM_Service.Convert(8.ToString(),
                UOM.Feet, UOM.Millimeter));
            }
            else if (method.Key == BracingMethodKey.Method1) { minimumLength = wallHeight / Math.Tan(Math.PI / 3); }
            //(Continuously Sheathed (MW or MS or GB)) 
            else if (isContinuouslySheathed)
            {
                minimumLength = getContinuouslySheathedMinPanel(wallHeight, maxOpeningHeight);
            }
            else
            {
                minimumLength = Convert.ToDouble(_UOM_Service.Convert(4.ToString(),
                UOM.Feet, UOM.Millimeter));
            }

            return minimumLength;
        }

        protected double getContinuouslySheathedMinPanel(double wallHeight, double maxOpeningHeight)
        {

            double minimumLength;
            int height = Convert.ToInt32(_UOM_Service.Convert(wallHeight.ToString(), UOM.Millimeter, UOM.Feet));
            int heightIncrement;

            // The ratio of the tallest opening to the wall height picks the band: above 0.85,
            // above 0.65 up to 0.85, or 0.65 and below.
            double openingPlusBrace = maxOpeningHeight / wallHeight;
            double lowBracePanel;

            // Within the two upper bands, the minimum is interpolated linearly between the band's
            // low and high panel lengths, each raised for walls taller than 8 ft.
            if (openingPlusBrace > .65)
            {
                double highOpeningPercentage;
                double lowOpeningPercentage;
                double highBracePanel;
                if (openingPlusBrace > .85)
                {
                    highOpeningPercentage = 100;
                    lowOpeningPercentage = 85;
                    lowBracePanel = 32;
                    highBracePanel = 48;
                    heightIncrement = 6;
                }
                else
                {
                    highOpeningPercentage = 85;
                    lowOpeningPercentage = 65;
                    lowBracePanel = 24;
                    highBracePanel = 32;
                    heightIncrement = 4;
                }

                // The low end grows by three quarters of the band's increment per foot, truncated,
                // so 4 becomes 3 and 6 becomes 4; the high end grows by the full increment.
                lowBracePanel = getPanelConstraint(height, lowBracePanel, (int)(heightIncrement * .75));
                highBracePanel = getPanelConstraint(height, highBracePanel, heightIncrement);

                // The ratio is turned into a percentage so it matches the band limits. Example: a
                // 9 ft wall with a 0.75 ratio gives low 24 + 3 = 27, high 32 + 4 = 36, and 27 + 9
                // / 20 × 10 = 31.5 in.
                double brace = openingPlusBrace * 100;

                minimumLength = getInterrelatedMinPanel(brace, highOpeningPercentage, lowOpeningPercentage, highBracePanel, lowBracePanel);
            }
            else //less than 65
            {
                // At 0.65 and below there is no interpolation: 24 in plus 3 in per foot above 8
                // ft, so a 10 ft wall needs 30 in.
                lowBracePanel = 24;
                heightIncrement = 3;
                minimumLength = getPanelConstraint(height, lowBracePanel, heightIncrement);
            }
            // Rounded up to a whole inch before conversion, so 31.5 in becomes 32 in, which is
            // 812.8 mm.
            minimumLength = Math.Ceiling(minimumLength);
            minimumLength = Convert.ToDouble(_UOM_Service.Convert(minimumLength.ToString(), UOM.Inch, UOM.Millimeter));

            return minimumLength;
        }

        protected double getInterrelatedMinPanel(double openingPercentage,
            double highOpeningPercentage, double lowOpeningPercentage,
            double highBracePanel, double lowBracedPanel)
        {
            // Straight-line interpolation between (lowOpeningPercentage, lowBracedPanel) and
            // (highOpeningPercentage, highBracePanel). It returns the low panel at the low
            // percentage and the high panel at the high percentage.
            double minimumLength = (highBracePanel - lowBracedPanel) / (highOpeningPercentage - lowOpeningPercentage)
                * (openingPercentage - lowOpeningPercentage) + lowBracedPanel;
            return minimumLength;
        }

        /// <summary>
        /// Gets the panel constraint.
        /// </summary>
        /// <param name="wallHeightFeet">The wall heigth feet.</param>
        /// <param name="lowBracedPanelConstraint">The low braced panel constraint.</param>
        /// <returns></returns>
        protected double getPanelConstraint(int wallHeightFeet, double lowBracedPanelConstraint, int heightIncrementInches)
        {
            // Adds the increment once per foot above 8 for walls of 9 to 12 ft; any other height,
            // 8 included, returns the base value unchanged.
            switch (wallHeightFeet)
            {
                case 9:
                    lowBracedPanelConstraint += heightIncrementInches;
                    break;
                case 10:
                    lowBracedPanelConstraint += heightIncrementInches * 2;
                    break;
                case 11:
                    lowBracedPanelConstraint += heightIncrementInches * 3;
                    break;
                case 12:
                    lowBracedPanelConstraint += heightIncrementInches * 4;
                    break;
            }
            return lowBracedPanelConstraint;
        }

        protected WallBracingSolutionCollection removeUnnecessaryShearBraces(WallBracingSolution startingSolution, WallBracingSolutionCollection returnSolutionSet)
        {
            // Reads the number before the percent sign of the required percentage string, so 37%
            // becomes 0.37.
            double percentBracedRequired = Convert.ToDouble(startingSolution.BracedWallRequired.TrimEnd('%')) / 100;
            // x tracks the index of the current panel so that the matching panel can be removed
            // from the copy.
            int x = 0;
            foreach (Bracing brace in startingSolution.BracedWallLine.Bracings)
            {
                // Only alternate panels are candidates for removal; standard panels always stay.
                if (brace.BracingType.IsAlternateBracing)
                {
                    // The candidate is a clone of the current solution with the panel at index x
                    // removed.
                    WallBracingSolution solution = startingSolution.Clone();
                    solution.BracedWallLine.Bracings.RemoveAt(x);
                    
                    // Supplied bracing is recomputed from the remaining panels and compared with
                    // the original requirement.
                    double percentBraced = getPercentBraced(solution.BracedWallLine.Bracings, solution.BracedWallLine.Length);

                    // A candidate that still meets the requirement and passes validation is kept,
                    // then reduced further by recursion. Because duplicates are rejected, reaching
                    // the same panel set by removing panels in another order adds nothing.
                    if (percentBracedRequired <= percentBraced && this.solutionIsUniqueAndValid(returnSolutionSet, solution))
                    {
                        // The supplied string uses the same rounding as the required string.
                        solution.BracedWallSupplied = this.getPercentRequired(percentBraced);
                        returnSolutionSet.Add(solution);
                        returnSolutionSet = this.removeUnnecessaryShearBraces(solution, returnSolutionSet);
                    }
                }
                x++;
            }
            return returnSolutionSet;
        }

        protected double getPercentBraced(BracingCollection bracings, double wallLength)
        {
            double totalPanelLength = 0;
            foreach (Bracing brace in bracings)
            {
                // Every alternate panel counts as 4 ft whatever its real length, while standard
                // panels count their own length. Example: one 4 ft standard panel and one
                // alternate panel on a 20 ft wall give 8 / 20 = 0.4.
                if (brace.BracingType.IsAlternateBracing)
                {
                    totalPanelLength += Convert.ToDouble(_UOM_Service.Convert(4.ToString(),
                    UOM.Feet, UOM.Millimeter));
                }
                else { totalPanelLength += brace.Length; }
            }
            double percentBraced = totalPanelLength / wallLength;
            return percentBraced;
        }

        /// <summary>
        /// Gets the start locations to be used in permutaion calculations
        /// </summary>
        /// <param name="startLocation">The start location.</param>
        /// <param name="midPoint">The mind point.</param>
        /// <param name="defaultMethodSolution">The default method solution.</param>
        /// <returns></returns>
        protected List<double> getStartLocations(double startLocation, double midPoint, WallBracingSolution defaultMethodSolution)
        {
            // The end-of-wall limit, in millimeters, bounds how far right the start points may go;
            // a limit of 0 is replaced by 96 inches, which is 2438.4 mm.
            double maxDistanceFromWallEnd = getMaxDistanceFromEndOfWall(defaultMethodSolution);
            if (maxDistanceFromWallEnd == 0) //panels are closer to the center of the wall, and start at the center
            {
                maxDistanceFromWallEnd = Convert.ToDouble(_UOM_Service.Convert(96.ToString(), UOM.Inch, UOM.Millimeter));
            }

            double rightestStart = startLocation;

            double panelLength;
            // The step between start points is the minimum panel length for the first panel's
            // type, so each shift moves by one panel.
            if (defaultMethodSolution.BracedWallLine.Bracings[0].BracingType.IsAlternateBracing)
            {
                panelLength = getMinimumAlternatePanelLength(defaultMethodSolution.BracedWallLine.Bracings[0].BracingType,
                    defaultMethodSolution.BracedWallLine.ConditionSlashStory,
                    defaultMethodSolution.BracedWallLine.SeismicWindDesignCategory,
                    defaultMethodSolution.BracedWallLine.Height);
            }
            else
            {
                panelLength = getMinimumStandardPanelLength(defaultMethodSolution.Method,
                    defaultMethodSolution.BracedWallLine.Location,
                    defaultMethodSolution.BracedWallLine.IsContinuouslySheathed,
                    defaultMethodSolution.BracedWallLine.Height,
                    defaultMethodSolution.BracedWallLine.MaxOpeningHeight);
            }

            // The farthest point at which a panel could begin and still fit before the wall end.
            double lastPlaceToBeginPanelLength = defaultMethodSolution.BracedWallLine.Length - panelLength;
            // The upper bound for start points is the larger of the end-of-wall limit and the
            // midpoint, or the last fitting start when there is only one panel.
            double leftEndPoint = getLeftSidePanelStartingEndPoint(defaultMethodSolution.BracedWallLine.Bracings.Count, midPoint, lastPlaceToBeginPanelLength, maxDistanceFromWallEnd);

            List<double> startingLocations = new List<double>();

            // The do-while always records the original start, even if it already lies past the
            // bound; each value is converted from millimeters to inches when added. Example: start
            // 0, step 1219.2 and bound 2438.4 give 0, 48 and 96 in. A step of -1, the no-value
            // marker, keeps the original start alone.
            do
            {
                startingLocations.Add(Convert.ToDouble(_UOM_Service.Convert(rightestStart.ToString(), UOM.Millimeter, UOM.Inch)));
                rightestStart += panelLength;
            } while (panelLength > 0 && rightestStart <= leftEndPoint);
            return startingLocations;
        }

        protected double getLeftSidePanelStartingEndPoint(int wallbracingsCount, double midPoint, double lastPossiblePanelStartPoint, double lastPlaceFromEndOfWall)
        {
            List<double> checkSet = new List<double>();
            // With more than one panel the midpoint is compared; with one panel the last fitting
            // start is. The list is sorted and its last entry is returned, which is the larger
            // value.
            if (wallbracingsCount > 1) { checkSet.Add(midPoint); }
            else { checkSet.Add(lastPossiblePanelStartPoint); }
            checkSet.Add(lastPlaceFromEndOfWall);
            checkSet.Sort();
            return checkSet[checkSet.Count - 1];
        }

        protected List<double> getEndLocations(double endLocation, double midPoint, WallBracingSolution defaultMethodSolution)
        {
            double maxDistanceFromWallEnd = getMaxDistanceFromEndOfWall(defaultMethodSolution);
            if (maxDistanceFromWallEnd == 0) //panels are closer to the center of the wall, and start at the center
            {
                maxDistanceFromWallEnd = Convert.ToDouble(_UOM_Service.Convert(96.ToString(), UOM.Inch, UOM.Millimeter));
            }

            List<double> returnList = new List<double>();

            // A single panel keeps only the original end point, so for such walls only the start
            // moves.
            int x = defaultMethodSolution.BracedWallLine.Bracings.Count;
            if (x == 1)
            {
                returnList.Add(endLocation);
                return returnList;
            }
            else
            {
                double panelLength;
                if (defaultMethodSolution.BracedWallLine.Bracings[0].BracingType.IsAlternateBracing)
                {
                    panelLength = getMinimumAlternatePanelLength(defaultMethodSolution.BracedWallLine.Bracings[0].BracingType,
                    defaultMethodSolution.BracedWallLine.ConditionSlashStory,
                    defaultMethodSolution.BracedWallLine.SeismicWindDesignCategory,
                    defaultMethodSolution.BracedWallLine.Height);
                }
                else
                {
                    panelLength = getMinimumStandardPanelLength(defaultMethodSolution.Method,
                    defaultMethodSolution.BracedWallLine.Location,
                    defaultMethodSolution.BracedWallLine.IsContinuouslySheathed,
                    defaultMethodSolution.BracedWallLine.Height,
                    defaultMethodSolution.BracedWallLine.MaxOpeningHeight);
                }

                double wallLength = defaultMethodSolution.BracedWallLine.Length;

                // Starts at the wall's full length and steps down by one panel while staying at or
                // above the lower bound and within the wall (a step of -1 keeps the full length
                // alone); each value is stored in inches.
                double leftestStart = wallLength;
                // Example: a 6096 mm wall with a 3810 mm limit and a 1219.2 mm panel gives a bound
                // of 3505.2 mm, so the end points are 240, 192 and 144 in.
                double rightEndPoint = getRightSidePanelLastEndingPoint(wallLength, midPoint, maxDistanceFromWallEnd, panelLength);

                while (leftestStart >= rightEndPoint && leftestStart <= wallLength)
                {
                    returnList.Add(Convert.ToDouble(_UOM_Service.Convert(leftestStart.ToString(), UOM.Millimeter, UOM.Inch)));
                    leftestStart -= panelLength;
                }
            }
            return returnList;
        }
        protected double getRightSidePanelLastEndingPoint(double wallLength, double midPoint, double lastPlaceFromEndOfWall, double panelLength)
        {
            // The lowest allowed end is the wall length minus the end-of-wall limit plus one
            // panel. It is raised to the midpoint if that is larger, and capped at the wall
            // length.
            double possibleEndingPoint = (wallLength - lastPlaceFromEndOfWall) + panelLength;
            double endingPoint;
            if (midPoint > possibleEndingPoint) { endingPoint = midPoint; }
            else if (possibleEndingPoint > wallLength) { endingPoint = wallLength; }
            else { endingPoint = possibleEndingPoint; }
            return endingPoint;
        }

        /// <summary>
        /// Gets the length of the shortest panel.
        /// </summary>
        /// <param name="solution">The solution.</param>
        /// <returns></returns>
        protected double getShortestPanelLength(WallBracingSolution solution)
        {
            // A linear scan from the first panel. It needs at least one panel, returns the first
            // of several equal shortest lengths, and works in the stored unit.
            Bracing smallestBracing = solution.BracedWallLine.Bracings[0];

            foreach (Bracing brace in solution.BracedWallLine.Bracings)
            {
                if (brace.Length < smallestBracing.Length) { smallestBracing = brace; }
            }
            return smallestBracing.Length;
        }

        #endregion

        /// <summary>
        /// Orders solutions by fewest alternate panels, then lowest supplied percentage, then
        /// smallest combined gap at both wall ends, with the left gap breaking the final tie.
        /// </summary>
        protected class solutionOrderer : IComparer<WallBracingSolution>
        {
            public int Compare(WallBracingSolution x, WallBracingSolution y)
            {
                int orderedBy;

                solutionBracingComparer bracingComparer = new solutionBracingComparer();
                orderedBy = bracingComparer.Compare(x, y);
                if (orderedBy != 0) { return orderedBy; }

                solutionPercentSuppliedComparer percentSuppliedComparer = new solutionPercentSuppliedComparer();
                orderedBy = percentSuppliedComparer.Compare(x, y);
                if (orderedBy != 0) { return orderedBy; }

                solutionTotalDistanceFromBothEndOfWallComparer TotalDistanceComparer = new solutionTotalDistanceFromBothEndOfWallComparer();
                orderedBy = TotalDistanceComparer.Compare(x, y);

                return orderedBy;
            }

            protected class solutionBracingComparer : IComparer<WallBracingSolution>
            {
                public int Compare(WallBracingSolution x, WallBracingSolution y)
                {
                    int orderedBy;

                    // Counts panels whose type is alternate bracing; the solution with fewer sorts
                    // first.
                    int xPanels = getSolutionAlternateCount(x);
                    int yPanels = getSolutionAlternateCount(y);

                    orderedBy = xPanels.CompareTo(yPanels);
                    return orderedBy;
                }

                protected int getSolutionAlternateCount(WallBracingSolution solution)
                {
                    int alternateCount = 0;
                    foreach (Bracing brace in solution.BracedWallLine.Bracings)
                    {
                        if (brace.BracingType.IsAlternateBracing) { alternateCount++; }
                    }
                    return alternateCount;
                }
            }
            protected class solutionPercentSuppliedComparer : IComparer<WallBracingSolution>
            {
                public int Compare(WallBracingSolution x, WallBracingSolution y)
                {
                    // Drops the trailing percent sign and parses the rest, so 37% compares as 37.
                    int xPercentSupplied = Convert.ToInt32(x.BracedWallSupplied.Substring(0, x.BracedWallSupplied.Length - 1));
                    int yPercentSupplied = Convert.ToInt32(y.BracedWallSupplied.Substring(0, y.BracedWallSupplied.Length - 1));

                    return xPercentSupplied.CompareTo(yPercentSupplied);
                }
            }
            protected class solutionTotalDistanceFromBothEndOfWallComparer : IComparer<WallBracingSolution>
            {
                public int Compare(WallBracingSolution x, WallBracingSolution y)
                {
                    // Left gap plus right gap, the same quantities checked against the end-of-wall
                    // limit. Example: on a 6096 mm wall, panels running from 600 to 1800 and from
                    // 4000 to 5800 give 600 + 296 = 896.
                    double xDistanceFromEnds = (x.BracedWallLine.Bracings[0].Distance) +
                                        (x.BracedWallLine.Length
                                        - (x.BracedWallLine.Bracings[x.BracedWallLine.Bracings.Count - 1].Distance
                                        + x.BracedWallLine.Bracings[x.BracedWallLine.Bracings.Count - 1].Length));

                    double yDistanceFromEnds = (y.BracedWallLine.Bracings[0].Distance) +
                                        (y.BracedWallLine.Length
                                        - (y.BracedWallLine.Bracings[y.BracedWallLine.Bracings.Count - 1].Distance
                                        + y.BracedWallLine.Bracings[y.BracedWallLine.Bracings.Count - 1].Length));

                    int orderedBy = xDistanceFromEnds.CompareTo(yDistanceFromEnds);

                    // Equal totals fall back to the left gap, so the solution whose first panel is
                    // nearer the wall start comes first.
                    if (orderedBy == 0)
                    {
                        orderedBy = x.BracedWallLine.Bracings[0].Distance.CompareTo(y.BracedWallLine.Bracings[0].Distance);
                    }
                    return orderedBy;
                }
            }
        }
        protected class braceDistanceComparer : IComparer<Bracing>
        {
            public int Compare(Bracing x, Bracing y)
            {
                // Ascending by Distance, which is how getBracedWall returns panels from left to
                // right.
                return x.Distance.CompareTo(y.Distance);
            }
        }
        
    }
}
