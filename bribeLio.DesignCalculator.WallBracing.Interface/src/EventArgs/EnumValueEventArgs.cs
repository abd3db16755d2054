/*
 * Event data carrying one enum value as a string through a settable property; it is null until
 * set.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.EventArgs
{
    public class EnumValueEventArgs : System.EventArgs
    {
        private string enumValue;

        public string EnumValue
        {
            get { return enumValue; }
            set { enumValue = value; }
        }
    }
}
