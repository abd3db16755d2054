/*
 * Problem variant that keeps its own bindable wall-line list beside the base list, and pushes a
 * new design category to both lists.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class BindableWallBracingProblem : WallBracingProblem
    {       
        public new  BindableWallLineCollection WallLines
        {
            get { return _WallLines; }
            set { _WallLines = value; }
        }
        private BindableWallLineCollection _WallLines = new BindableWallLineCollection();

        public override SeismicWindDesignCategory SeismicWindDesignCategory
        {
            get { return base.SeismicWindDesignCategory; }
            // The base setter updates the base WallLines list, then this loop updates the separate
            // bindable list.
            set
            {
                base.SeismicWindDesignCategory = value;
                foreach (BindableWallLine w in WallLines)
                {
                    w.SeismicWindDesignCategory = value;
                }
            }
        }
    }
}
