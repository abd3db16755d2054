/*
 * Wall line that carries a list of bracing segments and keeps each segment's height equal to the
 * wall's height whenever the wall height is set.
 */
using System;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Properties;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class BracedWallLine : WallLine
    {
        protected BracingCollection _Bracings;

        public BracedWallLine()
        {
            Bracings = new BracingCollection();            
        }

        public BracedWallLine(WallLine wall)
        {
            // Bracings must exist before Height is copied below, because the overridden Height
            // setter loops over them.
            Bracings = new BracingCollection();
            AlternateBracing = wall.AlternateBracing;
            BuildingCode = wall.BuildingCode;
            ConditionSlashStory = wall.ConditionSlashStory;
            HasStoneSlashMasonryVeneer = wall.HasStoneSlashMasonryVeneer;
            Height = wall.Height;
            IsContinuouslySheathed = wall.IsContinuouslySheathed;
            Length = wall.Length;
            MaxOpeningHeight = wall.MaxOpeningHeight;
            Name = wall.Name;
            SeismicWindDesignCategory = wall.SeismicWindDesignCategory;
            Location = wall.Location;
            // The openings collection is shared, not copied, and the Dimension assignment after it
            // rewrites the dimension on those shared opening objects.
            Openings = wall.Openings;
            Dimension = wall.Dimension;
        }

        public override double Height
        {
            get
            {
                return base.Height;
            }
            set
            {
                // Example: with three bracings, a new height of 3000 leaves all three segments and
                // the wall at 3000.
                foreach (Bracing b in Bracings)
                {
                    b.Height = value;
                }

                base.Height = value;
            }
        }

        public BracingCollection Bracings
        { 
            get { return _Bracings; }
            set { _Bracings = value; }
        }
    }
}
