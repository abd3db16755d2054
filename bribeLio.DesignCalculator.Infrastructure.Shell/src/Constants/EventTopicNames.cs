/*
 * Shell-namespace subclass of the interface EventTopicNames type, adding no members.
 */
namespace bribeLio.DesignCalculator.Infrastructure.Shell.Constants
{
    public class EventTopicNames : bribeLio.DesignCalculator.Infrastructure.Interface.Constants.EventTopicNames
    {
        public EventTopicNames()
            : base()
        {
        }
    }
}
