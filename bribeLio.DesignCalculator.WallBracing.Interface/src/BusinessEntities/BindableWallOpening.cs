/*
 * Wall opening whose distance and length are edited as strings, hiding the base numeric values.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    public class BindableWallOpening : WallOpening
    {

        protected string _Distance;
        protected string _Length;
        public new string Distance
        {
            get { return _Distance; }
            set { _Distance = value; }
        }

        public new string Length
        {
            get { return _Length; }
            set { _Length = value; }
        }        

        /// <summary>
        /// Copies the description, the shared dimension object and the text values; the base
        /// numeric distance and length stay at the zero the base constructor sets.
        /// </summary>
        public new BindableWallOpening Clone()
        {
            BindableWallOpening bwo = new BindableWallOpening();
            bwo.Description = Description;
            bwo.Dimension = Dimension;
            bwo.Distance = Distance;
            bwo.Length = Length;

            return bwo;
        }
    }
}
