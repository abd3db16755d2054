/*
 * Wraps a BooleanYesOrNoKey as a value whose display text comes from the resource table; instances
 * compare equal when their keys match.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class BooleanYesOrNo : EnumValue<BooleanYesOrNoKey>
    {
        public BooleanYesOrNo(BooleanYesOrNoKey BooleanYesOrNoKey) : base(BooleanYesOrNoKey)
        {
        }

        protected override void SetValue()
        {
            // The key's enum member name is the resource key; a missing entry yields null.
            _Value = Resources.ResourceManager.GetString(Key.ToString());
        }

        public override bool Equals(object obj)
        {
            return obj is BooleanYesOrNo && ((BooleanYesOrNo)obj).Key == Key;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
