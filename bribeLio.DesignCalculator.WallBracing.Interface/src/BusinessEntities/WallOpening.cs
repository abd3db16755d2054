/*
 * One opening in a wall line, given by distance, length, an optional description and the dimension
 * reference that the owning wall keeps in sync.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallOpening
    {
        private double _Distance;
        private double _Length;
        private string _Description;
        protected WallLineDimension _Dimension;

        public WallOpening()
        {
            _Distance = 0;
            _Length = 0;
            _Dimension = new WallLineDimension(WallLineDimensionKey.CenterOfOpenings);
        }

        /// <summary>
        /// Unlike the default constructor, leaves Dimension null until the owning wall's Dimension
        /// setter or a caller assigns one.
        /// </summary>
        public WallOpening(double distance, double length)
        {
            _Distance = distance;
            _Length = length;
        }

        public double Distance
        {
            get { return _Distance; }
            set { _Distance = value; }
        }

        public double Length
        {
            get { return _Length; }
            set { _Length = value; }
        }

        public string Description
        {
            get { return _Description; }
            set { _Description = value; }
        }

        public WallLineDimension Dimension
        {
            get { return _Dimension; }
            set { _Dimension = value; }
        }

        /// <summary>
        /// Starts from the default constructor, then copies every field; the dimension object is
        /// shared with the original rather than duplicated.
        /// </summary>
        public WallOpening Clone()
        {
            WallOpening wo = new WallOpening();
            wo.Description = Description;
            wo.Dimension = Dimension;
            wo.Distance = Distance;
            wo.Length = Length;

            return wo;
        }
    }
}
