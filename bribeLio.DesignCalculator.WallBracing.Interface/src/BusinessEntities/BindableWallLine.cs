/*
 * Wall line for editing screens. It hides the numeric and boolean base properties behind text and
 * value-object versions kept in separate fields, so code holding a WallLine reference still sees
 * the base values.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class BindableWallLine : WallLine
    {
        #region Declarations
        protected string _Length;
        protected WallHeight _Height;
        protected string _MaxOpeningHeight;
        protected BooleanYesOrNo _IsContinuouslySheathed;
        protected BooleanYesOrNo _HasStoneSlashMasonryVeneer;

        /// <summary>
        /// Separate from the base class's openings field; the hiding Openings property and the
        /// Dimension setter below use only this one.
        /// </summary>
        private BindableWallOpeningCollection _Openings;
        #endregion

        #region Properties
        public new string Length
        {
            get { return _Length; }
            set { _Length = value; }
        }

        public new string MaxOpeningHeight
        {
            get { return _MaxOpeningHeight; }
            set { _MaxOpeningHeight = value; }
        }

        public new WallHeight Height
        {
            get {return _Height; }
            set { _Height = value; }
        }

        public new  BooleanYesOrNo IsContinuouslySheathed
        {
            get { return _IsContinuouslySheathed; }
            set { _IsContinuouslySheathed = value; }
        }

        public new  BooleanYesOrNo HasStoneSlashMasonryVeneer
        {
            get { return _HasStoneSlashMasonryVeneer; }
            set { _HasStoneSlashMasonryVeneer = value; }
        }

        /// <summary>
        /// Reads and writes the base _Dimension field, so the value is shared with the base
        /// Dimension getter.
        /// </summary>
        public new WallLineDimension Dimension
        {
            get
            {
                return _Dimension;
            }
            // Pushes the same dimension object onto every bindable opening before storing it; with
            // no openings list the loop is skipped.
            set
            {
                if (_Openings != null)
                {
                    foreach (BindableWallOpening wo in _Openings)
                    {
                        wo.Dimension = value;
                    }
                }
                _Dimension = value;
            }
        }

        public new BindableWallOpeningCollection Openings
        {
            get { return _Openings; }
            set { _Openings = value; }
        }
        #endregion
    }
}
