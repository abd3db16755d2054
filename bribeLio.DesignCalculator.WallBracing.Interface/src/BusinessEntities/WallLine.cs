/*
 * Core description of one wall line: size, location, openings, design settings and candidate
 * solutions. When ObjectBuilder builds it, the injection constructor copies the main problem's
 * category and code, and then SetDefaults fills in the rest. Setting Dimension propagates to the
 * openings. Subclasses override the virtual size properties, which BracedWallLine uses to keep its
 * bracings in step.
 */
using System;
using Microsoft.Practices.ObjectBuilder;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallLine
    {
        /// <summary>
        /// Resource key for the default wall name applied in SetDefaults.
        /// </summary>
        protected const string DEFAULT_WALL_LINE_NAME_KEY = "DefaultWallLineName";

        protected SeismicWindDesignCategory _SeismicWindDesignCategory;
        protected BuildingCode _BuildingCode;

        protected string _Name;
        protected double _Length;
        protected double _Height;
        protected double _MaxOpeningHeight;
        protected WallLineDimension _Dimension;
        protected WallLocation _Location;
        protected ConditionSlashStory _ConditionSlashStory;
        protected bool _IsContinuouslySheathed;
        protected bool _HasStoneSlashMasonryVeneer;
        protected AlternateBracing _AlternateBracing;

        protected WallOpeningCollection _Openings;
        /// <summary>
        /// Never set in this class; stays null until a caller assigns calculated solutions.
        /// </summary>
        protected WallBracingSolutionCollection _Solutions;

        private WallBracingSolution _SelectedSolution;

        /// <summary>
        /// Leaves every reference field null; callers such as BracedWallLine fill them in
        /// themselves.
        /// </summary>
        public WallLine()
        { }

        /// <summary>
        /// The Dependency attribute asks ObjectBuilder for the problem registered under the
        /// MainProblem name; the category and code objects are shared with it, not copied.
        /// </summary>
        [InjectionConstructor]
        public WallLine([Dependency(Name = Constants.EntityNames.MainProblem)] WallBracingProblem problem)
        {
            SeismicWindDesignCategory = problem.SeismicWindDesignCategory;
            BuildingCode = problem.BuildingCode;
        }

        public SeismicWindDesignCategory SeismicWindDesignCategory
        {
            get { return _SeismicWindDesignCategory; }
            set { _SeismicWindDesignCategory = value; }
        }

        public BuildingCode BuildingCode
        {
            get { return _BuildingCode; }
            set { _BuildingCode = value; }
        }

        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        public virtual double Length
        {
            get { return _Length; }
            set { _Length = value; }
        }

        /// <summary>
        /// Virtual; BracedWallLine's override also rewrites the height of every bracing.
        /// </summary>
        public virtual double Height
        {
            get { return _Height; }
            set { _Height = value; }
        }

        public virtual double MaxOpeningHeight
        {
            get { return _MaxOpeningHeight; }
            set { _MaxOpeningHeight = value; }
        }

        public WallLineDimension Dimension
        {
            get { return _Dimension; }
            // Every opening receives the same dimension instance; with Openings null the loop is
            // skipped and only the wall's value changes.
            set {
                if (_Openings != null)
                {
                    foreach(WallOpening o in _Openings)
                    {
                        o.Dimension = value;
                    }
                }
                _Dimension = value;             
            }
        }

        public WallLocation Location
        {
            get { return _Location; }
            set { _Location = value; }
        }

        public ConditionSlashStory ConditionSlashStory
        {
            get { return _ConditionSlashStory; }
            set { _ConditionSlashStory = value; }
        }

        public bool IsContinuouslySheathed
        {
            get { return _IsContinuouslySheathed; }
            set { _IsContinuouslySheathed = value; }
        }

        public bool HasStoneSlashMasonryVeneer
        {
            get { return _HasStoneSlashMasonryVeneer; }
            set { _HasStoneSlashMasonryVeneer = value; }
        }

        public AlternateBracing AlternateBracing
        {
            get { return _AlternateBracing; }
            set { _AlternateBracing = value; }
        }

        public WallOpeningCollection Openings
        {
            get { return _Openings; }
            set { _Openings = value; }
        }

        public WallBracingSolutionCollection Solutions
        {
            get { return _Solutions; }
            set { _Solutions = value; }
        }

        public WallBracingSolution SelectedSolution
        {
            get { return _SelectedSolution; }
            set { _SelectedSolution = value; }
        }

        [InjectionMethod]
        public void SetDefaults()
        {
            // Keeps a category injected by the constructor and falls back to the default only when
            // none was set; BuildingCode is not touched here.
            SeismicWindDesignCategory = _SeismicWindDesignCategory ?? new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.CorWind_LT_110mph);
            AlternateBracing = new AlternateBracing(AlternateBracingKey.bribeLioShearBrace);
            ConditionSlashStory = new ConditionSlashStory(ConditionSlashStoryKey.OneStory);
            // Openings is created before Dimension so the Dimension setter has a list to walk,
            // though at this point it is empty.
            Openings = new WallOpeningCollection();
            Dimension = new WallLineDimension(WallLineDimensionKey.CenterOfOpenings);
            HasStoneSlashMasonryVeneer = _HasStoneSlashMasonryVeneer = false;
            // Writing the field and then the property also runs any setter override, such as
            // BracedWallLine updating its bracings.
            Height = _Height = 2438.4;
            IsContinuouslySheathed = _IsContinuouslySheathed = false;
            Length = _Length = 9144d;
            Location = new WallLocation(WallLocationKey.ExteriorWall);
            MaxOpeningHeight = _MaxOpeningHeight = 2032d;
            // A missing resource entry leaves Name null.
            Name = Resources.ResourceManager.GetString(DEFAULT_WALL_LINE_NAME_KEY);
        }
    }
}
