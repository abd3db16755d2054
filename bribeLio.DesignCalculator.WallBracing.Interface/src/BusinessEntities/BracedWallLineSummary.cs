/*
 * Flat, all-string record describing one braced wall line. Each property stores and returns its
 * text unchanged, with no conversion, validation or link to any WallLine or solution object.
 */
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class BracedWallLineSummary
    {
        protected string _Name;
        protected string _Length;
        protected string _Location;
        /// <summary>
        /// One string holds both condition and story, unlike WallLine, which uses a
        /// ConditionSlashStory value object.
        /// </summary>
        protected string _ConditionStory;
        protected string _BracingRequired;
        protected string _BracingSupplied;
        protected string _BracingDescription;
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        public string Length
        {
            get { return _Length; }
            set { _Length = value; }
        }

        public string Location
        {
            get { return _Location; }
            set { _Location = value; }
        }

        public string ConditionStory
        {
            get { return _ConditionStory; }
            set { _ConditionStory = value; }
        }

        /// <summary>
        /// Holds the required bracing as preformatted text, so any numeric comparison with
        /// BracingSupplied must parse both strings first.
        /// </summary>
        public string BracingRequired
        {
            get { return _BracingRequired; }
            set { _BracingRequired = value; }
        }

        public string BracingSupplied
        {
            get { return _BracingSupplied; }
            set { _BracingSupplied = value; }
        }

        public string BracingDescription
        {
            get { return _BracingDescription; }
            set { _BracingDescription = value; }
        }
    }
}
