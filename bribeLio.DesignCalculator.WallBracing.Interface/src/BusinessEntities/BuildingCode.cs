/*
 * Building-code value whose display text is read from the resource table by key name.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class BuildingCode : EnumValue<BuildingCodeKey>
    {
        /// <summary>
        /// Parameterless constructor that passes no key to the base type.
        /// </summary>
        public BuildingCode()
        {
        }

        public BuildingCode(BuildingCodeKey buildingCodeKey) : base(buildingCodeKey)
        {
        }

        protected override void SetValue()
        {
            _Value = Resources.ResourceManager.GetString(Key.ToString());
        }
    }
}
