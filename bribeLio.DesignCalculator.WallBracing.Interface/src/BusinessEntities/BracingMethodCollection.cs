/*
 * Bindable list of bracing methods where membership is decided by key alone.
 */
using System.ComponentModel;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class BracingMethodCollection : BindingList<BracingMethod>
    {
        /// <summary>
        /// Hides the base Contains, so it applies only through a BracingMethodCollection reference;
        /// instances with different locations but the same key count as present.
        /// </summary>
        public bool Contains(BracingMethod method)
        {
            BracingMethod m = findMethod(method);
            if (m == null)
            {
                return false;
            }
            return true;
        }

        protected BracingMethod findMethod(BracingMethod method)
        {
            foreach(BracingMethod bm in this)
            {
                if(bm.Key == method.Key)
                {
                    return bm;
                }
            }
            return null;
        }
    }
}
