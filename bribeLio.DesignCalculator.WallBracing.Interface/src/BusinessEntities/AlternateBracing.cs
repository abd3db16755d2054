/*
 * Wraps an AlternateBracingKey as a value whose display text comes from the resource table; two
 * instances are equal when their keys match.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class AlternateBracing : EnumValue<AlternateBracingKey>
    {
        public AlternateBracing(AlternateBracingKey alternateBracingKey) : base(alternateBracingKey)
        {
        }

        protected override void SetValue()
        {
            // Looks the text up by the key's enum member name; a missing resource entry gives
            // null.
            _Value = Resources.ResourceManager.GetString(Key.ToString());
        }

        public override bool Equals(object obj)
        {
            return obj is AlternateBracing && ((AlternateBracing) obj).Key == Key;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
