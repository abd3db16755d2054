/*
 * Top-level input for a wall-bracing calculation: a job, a design category, a building code and
 * the wall lines. Setting the category or code copies that same object onto every current wall
 * line. The customer and location properties read and write through the Job, which must be set
 * first. ObjectBuilder builds it with the parameterless constructor and then calls SetupDefaults.
 */
using System;
using Microsoft.Practices.ObjectBuilder;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallBracingProblem
    {
        private Job _Job;
        private SeismicWindDesignCategory _SeismicWindDesignCategory;
        private BuildingCode _BuildingCode;

        /// <summary>
        /// Starts as an empty list so the category and code setters can loop over it before any
        /// walls are added.
        /// </summary>
        private WallLineCollection _WallLines = new WallLineCollection();

        [InjectionConstructor]
        public WallBracingProblem()
        {}

        public WallBracingProblem(Job job, SeismicWindDesignCategory seismicwinddesigncategory, BuildingCode buildingcode, WallLineCollection walllines)
        {
            _Job = job;
            _SeismicWindDesignCategory = seismicwinddesigncategory;
            _BuildingCode = buildingcode;
            _WallLines = walllines;
        }

        public Job Job
        {
            get { return _Job; }
            set { _Job = value; }
        }

        public virtual SeismicWindDesignCategory SeismicWindDesignCategory
        {
            get { return _SeismicWindDesignCategory; }
            set
            {
                // Wall lines added later do not receive this value unless their own constructor
                // copies it, as WallLine's injection constructor does.
                foreach(WallLine w in WallLines)
                {
                    w.SeismicWindDesignCategory = value;
                }
                _SeismicWindDesignCategory = value;
            }
        }

        public BuildingCode BuildingCode
        {
            get { return _BuildingCode; }
            set
            {
                foreach(WallLine w in WallLines)
                {
                    w.BuildingCode = value;
                }
                _BuildingCode = value;
            }
        }

        public WallLineCollection WallLines
        {
            get { return _WallLines; }
            set { _WallLines = value; }
        }

        /// <summary>
        /// Throws NullReferenceException when Job is null, for example after the four-argument
        /// constructor receives a null job.
        /// </summary>
        public String Customer
        {
            get { return Job.Customer; }
            set { Job.Customer = value; }
        }

        public String Project
        {
            get { return Job.Project; }
            set { 
                Job.Project = value;
            }
        }

        public String City
        {
            get { return Job.City; }
            set
            {
                Job.City = value;
            }
        }

        public String County
        {
            get { return Job.County; }
            set
            {
                Job.County = value;
            }
        }

        public String State
        {
            get { return Job.State; }
            set
            {
                Job.State = value;
            }
        }

        [InjectionMethod]
        public void SetupDefaults()
        {
            // WallLines is replaced first, so the category and code below are applied to the new
            // empty list rather than to existing walls.
            WallLines = new WallLineCollection();
            Job = new Job();
            SeismicWindDesignCategory = new SeismicWindDesignCategory(SeismicWindDesignCategoryKey.CorWind_LT_110mph);
            BuildingCode = new BuildingCode(BuildingCodeKey.IRC_2006);
        }

        /// <summary>
        /// Takes references, not copies. The category and code are pushed onto this problem's
        /// current walls before WallLines is replaced by the other problem's list.
        /// </summary>
        public void SetToProblem(WallBracingProblem problem)
        {
            this.Job = problem.Job;
            this.SeismicWindDesignCategory = problem.SeismicWindDesignCategory;
            this.BuildingCode = problem.BuildingCode;
            this.WallLines = problem.WallLines;
        }
    }
}
