/*
 * Module entry point: the framework builds it with the root work item, and loading starts a child
 * work item whose controller adds the module's services, menus and views.
 */
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.ObjectBuilder;
using bribeLio.DesignCalculator.Infrastructure.Interface;
using bribeLio.DesignCalculator.WallBracing.Constants;

namespace bribeLio.DesignCalculator.WallBracing
{
    public class Module : ModuleInit
    {
        private WorkItem _rootWorkItem;

        [InjectionConstructor]
        public Module([ServiceDependency] WorkItem rootWorkItem)
        {
            _rootWorkItem = rootWorkItem;
        }

        public override void Load()
        {
            base.Load();

            // Everything the controller registers lives in this child work item.
            ControlledWorkItem<ModuleController> moduleController = _rootWorkItem.WorkItems.AddNew<ControlledWorkItem<ModuleController>>();
            moduleController.Controller.Run();
        }
    }
}
