/*
 * One bracing segment on a wall line: position, length, height and type, with type-aware text
 * formatting, field-by-field comparison and copying.
 */
using System;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class Bracing
    {
        /// <summary>
        /// Caller-supplied formatter that turns the numeric height into the text appended by
        /// ToString(ConvertHeight).
        /// </summary>
        public delegate string ConvertHeight(double Height);

        protected double _Distance;
        protected double _Length;
        protected double _Height;
        protected BracingType _BracingType;

        public Bracing(double height)
        {
            Height = height;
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

        public double Height
        {
            get { return _Height; }
            set { _Height = value; }
        }

        public BracingType BracingType
        {
            get { return _BracingType; }
            set { _BracingType = value; }
        }

        /// <summary>
        /// Only alternate bracing types get a height suffix. A type whose Value is V, with a
        /// formatter returning 8ft, gives Vx8ft; other types return Value alone.
        /// </summary>
        public string ToString(ConvertHeight heightConverter)
        {
            String bracingTypeString = BracingType.Value;
            if (BracingType.IsAlternateBracing)
            {
                bracingTypeString += "x" + heightConverter(Height);
            }
            return bracingTypeString;
        }

        public override string ToString()
        {
            String bracingTypeString = BracingType.Value;
            if(BracingType.IsAlternateBracing)
            {
                // Uses the double's default culture formatting, so a height of 2438.4 yields
                // Vx2438.4 under a dot-decimal culture.
                bracingTypeString += "x" + Height;
            }
            return bracingTypeString;
        }

        /// <summary>
        /// All four fields must match exactly, using == on the doubles; the argument must not be
        /// null.
        /// </summary>
        public bool Equals(Bracing comparingBracing)
        {
            bool isEqual = (comparingBracing.BracingType.Key == BracingType.Key) &&
              (comparingBracing.Distance == Distance) &&
              (comparingBracing.Height == Height) && 
              (comparingBracing.Length == Length);
            return isEqual;
        }

        public Bracing Clone()
        {
            // The copy shares the same BracingType instance.
            Bracing bracing = new Bracing(Height);
            bracing.BracingType = BracingType;
            bracing.Distance = Distance;
            bracing.Length = Length;
            return bracing;
        }
    }
}
