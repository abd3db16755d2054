/*
 * Serializable bindable list of BuildingCode values for data binding.
 */
using System;
using System.ComponentModel;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class BuildingCodeCollection : BindingList<BuildingCode>
    {
    }
}
