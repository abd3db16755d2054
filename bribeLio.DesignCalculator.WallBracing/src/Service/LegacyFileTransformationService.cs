/*
 * Reads a wall bracing job saved as XML by an older tool into a WallBracingProblem. The
 * JobInformation element supplies the job details and the seismic/wind category, each child of its
 * Walls element becomes a wall line, and each child of a wall line becomes an opening. Lengths are
 * turned into millimetres by the injected unit service. Wall lines with a stored calculation are
 * recalculated by the injected calculator service. Both services must be injected by the Composite
 * UI container before OpenLegacyFile is called.
 */
namespace bribeLio.DesignCalculator.WallBracing.Service
{
    using System;
    using System.Text;
    using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
    using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
    using bribeLio.DesignCalculator.WallBracing.Interface.Services;
    using Microsoft.Practices.CompositeUI;
    using System.Xml;
    public  class LegacyFileTransformationService:ILegacyFileTransformationService
    {
        #region Private Fields

        /// <summary>
        /// Used by getMM for every length read, and null until the container sets UomService.
        /// </summary>
        private IUnitOfMeasureService _UomService;
        /// <summary>
        /// Used only for wall lines that carry a stored calculation, and null until injected.
        /// </summary>
        private IWallBracingCalculatorService _CalculatorService;
        #endregion Private Fields
        #region Dependency Injection

        [ServiceDependency]
        public IUnitOfMeasureService UomService
        {
            set{_UomService=value;}
        }
        [ServiceDependency]
        public IWallBracingCalculatorService CalculatorService
        {
            set { _CalculatorService = value; }
        }
        #endregion Dependency Injection
        #region ILegacyFileTransformationService Members

        /// <summary>
        /// Explicit interface implementation, so it can be called only through an
        /// ILegacyFileTransformationService reference.
        /// </summary>
        WallBracingProblem ILegacyFileTransformationService.OpenLegacyFile(string filepath)
        {
            
            XmlDocument document = new XmlDocument();
            // With no resolver, external DTDs or entities that the file names are not fetched
            // while it loads.
            document.XmlResolver = null;
            document.Load(filepath);
            XmlNode rootNode = document.DocumentElement;
            WallBracingProblem  wallBracingProblem = new WallBracingProblem();
            // Wall lines are read before the job details, so a bad wall attribute fails the whole
            // load first.
            wallBracingProblem.WallLines = this.getWallLinesFromXML(rootNode);
            wallBracingProblem.Job = this.getJobInformationFromXML(rootNode);
            wallBracingProblem.SeismicWindDesignCategory = this.getSeismicWindDesignCategoryFromXML(rootNode);
            // The building code is fixed here rather than read from the file, and each wall line
            // gets the same key.
            wallBracingProblem.BuildingCode = new BuildingCode(BuildingCodeKey.IRC_2006);
            return wallBracingProblem;
        }
        #endregion ILegacyFileTransformationService Members
        #region Program Logic

        /// <summary>
        /// All five attributes must be present, because a missing one yields a null attribute and
        /// .Value then throws.
        /// </summary>
        private Job getJobInformationFromXML(XmlNode rootNode)
        {

            string builder;
            string jobname;
            string city;
            string county;
            string state;
            XmlNode jobInformationNode = rootNode.SelectSingleNode("JobInformation");
            jobname = jobInformationNode.Attributes["JobName"].Value;
            city = jobInformationNode.Attributes["City"].Value;
            county = jobInformationNode.Attributes["County"].Value;
            state = jobInformationNode.Attributes["State"].Value;
            builder = jobInformationNode.Attributes["Builder"].Value;
            return new Job(builder, jobname, city, county, state);
               
         }
        /// <summary>
        /// Runs once for the problem and again for each wall line, so every wall line gets its own
        /// category instance built from the same SDC text.
        /// </summary>
        private SeismicWindDesignCategory getSeismicWindDesignCategoryFromXML(XmlNode rootNode)
        {
            XmlNode jobInformationNode = rootNode.SelectSingleNode("JobInformation");
            return EnumConversion.SeismicDesignCategoryWindSpeed( jobInformationNode.Attributes["SDC"].Value);
            
        }
        private WallLineCollection getWallLinesFromXML(XmlNode rootNode)
        {
            WallLineCollection  wallLines= new WallLineCollection() ;
            XmlNode jobInformationNode = rootNode.SelectSingleNode("JobInformation");
            //get all the wall lines under walls
            if (jobInformationNode.HasChildNodes)
            {
                // Once JobInformation has any child, a Walls element is required, and every child
                // of Walls must carry all the attributes read below.
                XmlNode wallsNode = jobInformationNode.SelectSingleNode("Walls");
                foreach (XmlNode node in wallsNode)
                {
                    WallLine wallLine = new WallLine();
                    wallLine.Name = node.Attributes["WallLineName"].Value;
                    wallLine.Length = this.getMM(node.Attributes["TotalWallLength"].Value);
                    wallLine.Height = this.getMM(node.Attributes["WallHeight"].Value);;
                    wallLine.MaxOpeningHeight = this.getMM(node.Attributes["MaxOpeningHeight"].Value);
                    // Only the exact text "True" counts as true, so "true" gives false.
                    wallLine.HasStoneSlashMasonryVeneer= node.Attributes["StoneMasonryVeneer"].Value == "True";
                    wallLine.IsContinuouslySheathed = node.Attributes["ContinuousSheathing"].Value == "True";
                    wallLine.Location= EnumConversion.WallLocation(node.Attributes["WallLocation"].Value);
                    wallLine.ConditionSlashStory = EnumConversion.Condition2003(node.Attributes["ConditionStory"].Value);
                    wallLine.AlternateBracing = EnumConversion.BracingMethods(node.Attributes["AlternateBracingMethod"].Value);
                    WallLineDimension wallLineDimension = EnumConversion.WallLineDimension(node.Attributes["WallLineDimensions"].Value);
                    wallLine.Dimension= wallLineDimension;
                    //From Job node
                    wallLine.SeismicWindDesignCategory = this.getSeismicWindDesignCategoryFromXML(rootNode);
                    wallLine.BuildingCode= new BuildingCode(BuildingCodeKey.IRC_2006);
                    wallLine.Openings = this.getWallLineOpeningsFromXML(node, wallLineDimension);
                    if (this.hasCalculation(node))
                    {
                        // Any exception from parsing DesignMethod or from the calculator is
                        // swallowed. The wall line is still added, but without a selected
                        // solution.
                        try
                        {
                            wallLine = this.getCalculationWithDesignMethod(wallLine, node.Attributes["DesignMethod"].Value);
                        }
                        catch 
                        {
                            ;
                        }
                        
                    }
                        
                    wallLines.Add(wallLine);
                }
            }
            return wallLines;
        }
        private WallOpeningCollection getWallLineOpeningsFromXML(XmlNode wallLineNode, WallLineDimension wallLineDimension)
        {
            WallOpeningCollection wallOpenings = new WallOpeningCollection();
            // Every child node is taken as an opening in document order, and each must have
            // Distance and Width attributes.
            foreach (XmlNode openingNode in wallLineNode.ChildNodes)
            {
                WallOpening wallOpening = new WallOpening();
                wallOpening.Distance= this.getMM(openingNode.Attributes["Distance"].Value);
                wallOpening.Length = this.getMM(openingNode.Attributes["Width"].Value);
                wallOpening.Dimension = new WallLineDimension(wallLineDimension.Key);
                wallOpenings.Add(wallOpening);
                
            }
            double sumOfPreviousAndCurrentWallOpeningLength = 0;
            foreach (WallOpening wallOpening in wallOpenings)
            {
                // CenterOfOpenings trace with widths 800 and 600 and stored distances 1000 and 500. The
                // first opening has offset -400, giving Distance 600 and carry 1000. The second
                // has offset -300, giving Distance 1200 and carry 1500. With LeftToRight the offset is
                // 0, and the same input gives 1000 and 1800, then 2300 and 2900.
                var currentWallOpeningLength = wallOpening.Dimension.Key== WallLineDimensionKey.LeftToRight ? 0 : -wallOpening.Length/2;
                wallOpening.Distance = wallOpening.Distance + sumOfPreviousAndCurrentWallOpeningLength + currentWallOpeningLength;
                // The carry is built from the Distance just rewritten. For CenterOfOpenings it lands on
                // the opening's centre, and for LeftToRight on its end.
                sumOfPreviousAndCurrentWallOpeningLength = wallOpening.Distance + wallOpening.Length + currentWallOpeningLength;
            }

            return wallOpenings;
        }
        private bool hasCalculation(XmlNode wallLineNode)
        {
            string calcDescription = wallLineNode.Attributes["CalculationDescription"].Value;
            // Only a non-empty CalculationDescription counts as a stored calculation, and the
            // attribute itself must exist.
            return !calcDescription.Equals("");
        }
        /// <summary>
        /// Changes and returns the same wall line. The calculator sees every property set so far,
        /// so this must run after the openings are assigned. The first solution whose method key
        /// matches is selected, and with no match SelectedSolution is left untouched.
        /// </summary>
        private WallLine getCalculationWithDesignMethod(WallLine newWallLine, string designMethodDescription)
        {
            BracingMethod designMethod = EnumConversion.DesignMethods(designMethodDescription);
            newWallLine.Solutions = this._CalculatorService.GetMultipleSolutions(newWallLine);
            foreach (WallBracingSolution solution in newWallLine.Solutions)
            {
                if (solution.Method.Key.Equals(designMethod.Key))
                {
                    newWallLine.SelectedSolution = solution;
                    break;
                }
            }
            return newWallLine;
        }
        private double getMM(string feetInches)
        {
            return System.Convert.ToDouble(this._UomService.Convert(feetInches, UOM.FtInPrime16, UOM.MM));
        }
        #endregion Program Logic
    }
}
