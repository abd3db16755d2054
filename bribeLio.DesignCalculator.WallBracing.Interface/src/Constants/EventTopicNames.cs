/*
 * Event topic names, inherited with no additions from the infrastructure base class.
 */
namespace bribeLio.DesignCalculator.WallBracing.Interface.Constants
{
    public class EventTopicNames : Infrastructure.Interface.Constants.EventTopicNames
    {

    }
}
