/*
 * List of bracing segments with ordered element-wise comparison and a copy that clones each
 * segment.
 */
using System;
using System.Collections.Generic;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class BracingCollection : List<Bracing>
    {
        public bool Equals(BracingCollection comparingCollection)
        {
            // Order matters: lists holding the same bracings in different orders are unequal,
            // while two empty lists are equal.
            if(comparingCollection.Count != Count)
            {
                return false;
            }
            int index=0;
            foreach(Bracing b in comparingCollection)
            {
                if(!b.Equals(this[index++]))
                {
                    return false;
                }
            }
            return true;
        }

        public BracingCollection Clone()
        {
            // Each Bracing is cloned, so edits to the copy's segments leave the original
            // untouched.
            BracingCollection bracings = new BracingCollection();
            foreach(Bracing b in this)
            {
                bracings.Add(b.Clone());
            }
            return bracings;
        }
    }
}
