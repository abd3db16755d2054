/*
 * Shell-namespace subclass of the interface CommandNames type, adding nothing.
 */
namespace bribeLio.DesignCalculator.Infrastructure.Shell.Constants
{
    public class CommandNames : bribeLio.DesignCalculator.Infrastructure.Interface.Constants.CommandNames
    {
        public CommandNames():base() { }
    }
}
