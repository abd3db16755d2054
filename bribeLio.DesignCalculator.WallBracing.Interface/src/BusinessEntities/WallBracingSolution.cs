/*
 * One candidate bracing result for a wall: a braced copy of the wall, the chosen method, required
 * and supplied bracing text, a description, notes and a selection flag. The method picks up the
 * wall's location and sheathing when assigned, so the BracedWallLine must exist first, which the
 * constructor guarantees.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallBracingSolution
    {
        protected BracingMethod _Method;
        protected BracedWallLine _BracedWallLine;
        protected string _BracedWallRequired;
        protected string _BracedWallSupplied;
        protected WallBracingSolutionNoteCollection _AdditionalNotes;
        protected string _BracingDescription;

        private bool _IsSelected;

        public WallBracingSolution(WallLine wall)
        {
            // BracedWallLine copies the wall's scalar values but shares its openings collection.
            BracedWallLine = new BracedWallLine(wall);
            AdditionalNotes = new WallBracingSolutionNoteCollection();
            IsSelected = false;
        }
        
        public BracingMethod Method
        {
            get
            {
                return _Method;
            }
            set
            {
                // Stores the given method and then sets its location and sheathing from the braced
                // wall, which also refreshes its text; that object changes for every holder, and
                // null throws.
                _Method = value;
                _Method.Location = BracedWallLine.Location;
                _Method.IsContinuouslySheathed = BracedWallLine.IsContinuouslySheathed;
            }
        }

        public BracedWallLine BracedWallLine
        {
            get { return _BracedWallLine; }
            set { _BracedWallLine = value; }
        }

        public string BracedWallRequired
        {
            get { return _BracedWallRequired; }
            set { _BracedWallRequired = value; }
        }

        public string BracedWallSupplied
        {
            get { return _BracedWallSupplied; }
            set { _BracedWallSupplied = value; }
        }

        public WallBracingSolutionNoteCollection AdditionalNotes
        {
            get { return _AdditionalNotes; }
            set { _AdditionalNotes = value; }
        }

        public string BracingDescription
        {
            get { return _BracingDescription; }
            set { _BracingDescription = value; }
        }

        public bool IsSelected
        {
            get { return _IsSelected; }
            set { _IsSelected = value; }
        }

        public WallBracingSolution Clone()
        {
            // The copy gets its own new braced wall line and cloned bracings, but shares the notes
            // list, the method object and the openings with the original; IsSelected starts false.
            WallBracingSolution cloneSolution = new WallBracingSolution(BracedWallLine);
            cloneSolution.AdditionalNotes = AdditionalNotes;
            cloneSolution.BracedWallRequired = BracedWallRequired;
            cloneSolution.BracedWallSupplied = BracedWallSupplied;
            cloneSolution.BracingDescription = BracingDescription;
            cloneSolution.Method = Method;
            cloneSolution.BracedWallLine.Bracings = BracedWallLine.Bracings.Clone();
            return cloneSolution;
        }
    }
}
