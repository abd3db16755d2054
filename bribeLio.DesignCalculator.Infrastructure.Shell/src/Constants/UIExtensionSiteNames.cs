/*
 * Shell-namespace subclass of the interface UIExtensionSiteNames type, adding no members.
 */
namespace bribeLio.DesignCalculator.Infrastructure.Shell.Constants
{
    public class UIExtensionSiteNames : bribeLio.DesignCalculator.Infrastructure.Interface.Constants.UIExtensionSiteNames
    {
        public UIExtensionSiteNames()
        { }
    }
}
