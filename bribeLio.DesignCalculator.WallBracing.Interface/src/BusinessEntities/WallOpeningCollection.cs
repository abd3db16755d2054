/*
 * Serializable bindable list of WallOpening items whose Clone builds a new list holding each
 * opening's own Clone, in the same order; an empty list clones to an empty list.
 */
using System;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallOpeningCollection : System.ComponentModel.BindingList<WallOpening>
    {
        public WallOpeningCollection Clone()
        {
            WallOpeningCollection collection = new WallOpeningCollection();

            foreach (WallOpening wallOpening in this)
            {
                collection.Add(wallOpening.Clone());
            }

            return collection;
        }
    }
}
