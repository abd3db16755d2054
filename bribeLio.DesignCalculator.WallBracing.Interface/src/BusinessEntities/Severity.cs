/*
 * Severity value for solution notes, with display text read from the resource table by the key's
 * enum member name.
 */
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using System;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class Severity : EnumValue<SeverityKey>
    {
        public Severity(SeverityKey key) : base(key)
        {
        }

        protected override void SetValue()
        {
            _Value = Resources.ResourceManager.GetString(Key.ToString());
        }
    }
}
