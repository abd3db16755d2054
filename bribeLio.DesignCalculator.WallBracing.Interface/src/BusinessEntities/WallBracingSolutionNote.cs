/*
 * One note attached to a solution: text plus a Severity value, both null until assigned.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallBracingSolutionNote
    {
        protected string _Note;
        protected Severity _Severity;
        
        public string Note
        {
            get { return _Note; }
            set { _Note = value; }
        }
        public Severity Severity
        {
            get { return _Severity; }
            set { _Severity = value;}
        }
    }
}
