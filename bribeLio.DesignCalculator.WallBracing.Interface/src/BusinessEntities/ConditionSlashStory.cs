/*
 * Wraps a ConditionSlashStoryKey as a value with resource-table display text; instances compare
 * equal by key rather than by reference.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class ConditionSlashStory : EnumValue<ConditionSlashStoryKey>
    {
        public ConditionSlashStory(ConditionSlashStoryKey ConditionSlashStoryKey) : base(ConditionSlashStoryKey)
        {
        }

        protected override void SetValue()
        {
            // The key's enum member name is the resource key; a missing entry gives null.
            _Value = Resources.ResourceManager.GetString(Key.ToString());
        }

        public override bool Equals(object obj)
        {
            // The is check also rejects null, returning false.
            return obj is ConditionSlashStory && ((ConditionSlashStory) obj).Key == Key;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
