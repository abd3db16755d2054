/*
 * Wall-location choice wrapping a WallLocationKey, with resource-table display text and equality
 * by key; BracingMethod and BracingType append this key's name to pick the Method5 text.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallLocation : EnumValue<WallLocationKey>
    {
        public WallLocation(WallLocationKey wallLocationKey) : base(wallLocationKey)
        {
        }

        protected override void SetValue()
        {
            // Missing resource entries give null text.
            _Value = Resources.ResourceManager.GetString(Key.ToString());
        }

        public override bool Equals(object obj)
        {
            return obj is WallLocation && ((WallLocation)obj).Key == Key;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }    
}
