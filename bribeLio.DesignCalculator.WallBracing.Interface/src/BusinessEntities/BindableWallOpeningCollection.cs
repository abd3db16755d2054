/*
 * Bindable list of text-edited openings.
 */
using System.ComponentModel;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class BindableWallOpeningCollection : BindingList<BindableWallOpening>
    {
        /// <summary>
        /// Returns a new list in the same order; the openings are fresh objects but still share
        /// their dimension objects.
        /// </summary>
        public BindableWallOpeningCollection Clone()
        {
            BindableWallOpeningCollection bwoc = new BindableWallOpeningCollection();
            foreach(BindableWallOpening bwo in this)
            {
                bwoc.Add(bwo.Clone());
            }
            return bwoc;
        }
    }
}
