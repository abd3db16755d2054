/*
 * Holds one wall segment: a type and a length kept as strings, start and end positions rounded to
 * one decimal on construction, and an untyped Tag for caller data.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class WallSegment
    {
        protected string type;
        protected string length;
        protected double distanceX;
        protected double endX;
        object tag;

        public WallSegment(string type, string width, double distance, double end)
        {
            Type = type;
            // The width argument is stored as Length.
            Length = width;
            // Math.Round uses banker's rounding by default, so 2.25 becomes 2.2; values assigned
            // later through the setters are stored unrounded.
            DistanceX = System.Math.Round(distance, 1);
            endX = System.Math.Round(end, 1);
        }

        public string Length
        {
            get { return length; }
            set { length = value; }
        }

        public string Type
        {
            get { return type; }
            set { type = value; }
        }

        public double DistanceX
        {
            get { return distanceX; }
            set { distanceX = value; }
        }

        public double EndX
        {
            get { return endX; }
            set { endX = value; }
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }
    }
}
