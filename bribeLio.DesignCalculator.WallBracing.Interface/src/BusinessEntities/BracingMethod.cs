/*
 * Bracing-method value whose display text depends on the wall's location for Method5 and on
 * continuous sheathing for Method3; changing either input reselects the resource text.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class BracingMethod : EnumValue<BracingMethodKey>
    {
        #region Declarations

        private WallLocation _Location;
        private bool _IsContinuouslySheathed;

        #endregion

        #region Constructor

        public BracingMethod(BracingMethodKey key) : base(key)
        {
            // Location starts as exterior wall so the Method5 text has a location to combine with.
            _Location = new WallLocation(WallLocationKey.ExteriorWall);
        }

        #endregion

        #region Public Properties

        public WallLocation Location
        {
            get { return _Location; }
            set
            {
                _Location = value;
                // Re-running SetValue keeps Value in step with the new location.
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

        #endregion

        #region Protected Methods
        protected override void SetValue()
        {
            // Method5 takes precedence: Method5 with location ExteriorWall looks up
            // Method5ExteriorWall, and Method3 with continuous sheathing looks up Method3True.
            // Everything else uses the bare member name.
            if(Location != null && Key == BracingMethodKey.Method5)
            {
                _Value = Resources.ResourceManager.GetString(Key.ToString() + Location.Key);
            }
            else if((IsContinuouslySheathed) && (Key == BracingMethodKey.Method3))
            {
                _Value = Resources.ResourceManager.GetString(Key + IsContinuouslySheathed.ToString());
            }
            else
            {
                _Value = Resources.ResourceManager.GetString(Key.ToString());
            }
        }

        #endregion
    }
}
