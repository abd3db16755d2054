/*
 * Bracing-type value that classifies certain keys as alternate bracing and, like BracingMethod,
 * picks its display text from the key plus location or sheathing state.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using System.Text;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class BracingType : EnumValue<BracingTypeKey>
    {
        /// <summary>
        /// Unlike BracingMethod, no default location is set, so Location stays null until assigned.
        /// </summary>
        private WallLocation _Location;
        private bool _IsContinuouslySheathed;

        public BracingType(BracingTypeKey key) : base(key)
        {
        }

        /// <summary>
        /// True for exactly nine keys; Bracing.ToString uses this to decide whether to append the
        /// height.
        /// </summary>
        public bool IsAlternateBracing
        {
            get
            {
                switch (Key)
                {
                    case BracingTypeKey.ISB12:
                    case BracingTypeKey.ISB18:
                    case BracingTypeKey.ISP16:
                    case BracingTypeKey.ISP18:
                    case BracingTypeKey.ISP24:
                    case BracingTypeKey.IRC28:
                    case BracingTypeKey.IRC32:
                    case BracingTypeKey.IRC38:
                    case BracingTypeKey.IRC42:
                        return true;
                }
                return false;
            }
        }

        public WallLocation Location
        {
            get { return _Location; }
            // Setting Location or IsContinuouslySheathed re-runs SetValue, so Value tracks the
            // latest inputs.
            set
            {
                _Location = value;
                SetValue();
            }
        }
        public bool IsContinuouslySheathed
        {
            get { return _IsContinuouslySheathed; }
            set
            {
                _IsContinuouslySheathed = value;
                SetValue();
            }
        }

        protected override void SetValue()
        {
            // Resource key examples: Method5 with ExteriorWall gives Method5ExteriorWall, and
            // Method3 with sheathing gives Method3True. Without a location, Method5 falls through
            // to the bare member name.
            if (Location != null && Key == BracingTypeKey.Method5)
            {
                _Value = Resources.ResourceManager.GetString(Key.ToString() + Location.Key);
            }
            else if ((IsContinuouslySheathed) && (Key == BracingTypeKey.Method3))
            {
                // The concatenation uses the enum name and the bool's text, which is always True
                // in this branch.
                _Value = Resources.ResourceManager.GetString(Key + IsContinuouslySheathed.ToString());
            }
            else
            {
                _Value = Resources.ResourceManager.GetString(Key.ToString());
            }
        }
    }
}
