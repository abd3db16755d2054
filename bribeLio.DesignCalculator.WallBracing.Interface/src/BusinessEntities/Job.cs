/*
 * Holds the customer, project and location text for a job; WallBracingProblem forwards its own
 * customer and location properties to this object.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class Job
    {
        private string _Customer;
        private string _Project;
        private string _City;
        private string _County;
        private string _State;

        /// <summary>
        /// Starts every field as an empty string, so a freshly built job reads back empty strings,
        /// not null.
        /// </summary>
        public Job()
        {
            _Customer = string.Empty;
            _Project = string.Empty;
            _City = string.Empty;
            _County = string.Empty;
            _State = string.Empty;
        }

        public Job(string customer, string project, string city, string county, string state)
        {
            // Values are stored as given, including null; nothing is trimmed or checked.
            _Customer = customer;
            _Project = project;
            _City = city;
            _County = county;
            _State = state;
        }

        public string Customer
        {
            get { return _Customer; }
            set { _Customer = value; }
        }

        public string Project
        {
            get { return _Project; }
            set { _Project = value; }
        }

        public string City
        {
            get { return _City; }
            set { _City = value; }
        }

        public string County
        {
            get { return _County; }
            set { _County = value; }
        }

        public string State
        {
            get { return _State; }
            set { _State = value; }
        }

    }
}
