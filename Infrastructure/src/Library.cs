/*
 * The program's own services, and the application that registers them before any module loads.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Interface.ApplicationExceptions;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.WinForms;

namespace bribeLio.DesignCalculator.Infrastructure.Library
{
    /// <summary>Registers the program's services in the root work item before the shell and the modules.</summary>
    public abstract class SmartClientApplication<TWorkItem, TShell> : FormShellApplication<TWorkItem, TShell>
        where TWorkItem : WorkItem, new()
        where TShell : Form
    {
        /// <summary>
        /// Each service is added under its interface type as one shared instance, so every work
        /// item that asks the root for that interface gets the same object. base.AddServices runs
        /// first, so the framework's own services sit beside these.
        /// </summary>
        protected override void AddServices()
        {
            base.AddServices();
            RootWorkItem.Services.Add<IEntityTranslatorService>(new EntityTranslatorService());
            RootWorkItem.Services.Add<IUnitOfMeasureService>(new UnitOfMeasureService());
            RootWorkItem.Services.Add<IFileService>(new FileService());
            RootWorkItem.Services.Add<IMenuBarService>(new MenuBarService());
            RootWorkItem.Services.Add<ILifeCycleManager>(new LifeCycleManager());
        }
    }

    /// <summary>
    /// Millimetres, inches and feet as numbers, and feet and inches as text (30' 6 1/2"): text is
    /// read with or without the marks (a bare number is feet) and written to the sixteenth of an
    /// inch, inches always shown (8' 0").
    /// </summary>
    public class UnitOfMeasureService : IUnitOfMeasureService
    {
        private const double MillimetresPerInch = 25.4;
        /// <summary>
        /// Every part of this pattern is optional: feet with a prime mark, a dash, whole inches, a
        /// fraction with a nonzero denominator, and a closing double quote. TryParseFeetInches
        /// therefore checks that at least one number was captured.
        /// </summary>
        private static readonly Regex FeetInches = new Regex(
            @"^\s*(?:(?<ft>\d+(?:\.\d+)?)\s*')?\s*-?\s*(?:(?<in>\d+(?:\.\d+)?)(?:\s+|-)?)?(?:(?<num>\d+)\s*/\s*(?<den>[1-9]\d*))?\s*(?<mark>"")?\s*$");

        /// <summary>
        /// The value is turned into inches first, then written in the target unit. Numbers are
        /// rounded to four decimals in the current culture, and the text units use feet and inches.
        /// For example, 12 inches gives 304.8 in millimetres and 1 in feet.
        /// </summary>
        public string Convert(string value, UOM from, UOM to)
        {
            double inches = ToInches(value, from);
            switch (Kind(to))
            {
                case 'm': return Math.Round(inches * MillimetresPerInch, 4).ToString(CultureInfo.CurrentCulture);
                case 'i': return Math.Round(inches, 4).ToString(CultureInfo.CurrentCulture);
                case 'f': return Math.Round(inches / 12, 4).ToString(CultureInfo.CurrentCulture);
                default: return FormatFeetInches(inches);
            }
        }

        /// <summary>
        /// True for a bare non-negative number of feet, or for text the feet and inches pattern
        /// accepts; the parsed length is discarded.
        /// </summary>
        public bool CanParseFractionalFeet(string text) => TryParseFeetInches(text, out double inches);

        /// <summary>
        /// Many unit names collapse into four kinds: 'm' millimetres, 'i' inches, 'f' feet, and 't'
        /// for feet and inches text, which also takes any member not listed.
        /// </summary>
        private static char Kind(UOM unit)
        {
            switch (unit)
            {
                case UOM.INTERNAL: case UOM.MM: case UOM.Millimeter: case UOM.Millimeters: case UOM.Metric: return 'm';
                case UOM.Inch: case UOM.DecimalInch: case UOM.IMPERIALINCH: return 'i';
                case UOM.Feet: case UOM.DecimalFeet: return 'f';
                default: return 't';
            }
        }

        /// <summary>
        /// Numeric units are parsed in the current culture and scaled to inches, so 304.8
        /// millimetres gives 12 and 2 feet gives 24. Text units go through TryParseFeetInches, and
        /// a failed parse becomes a FormatException.
        /// </summary>
        private static double ToInches(string value, UOM from)
        {
            char kind = Kind(from);
            if (kind == 't')
            {
                if (!TryParseFeetInches(value, out double inches))
                    throw new FormatException("Not a length in feet and inches: " + value);
                return inches;
            }
            double number = double.Parse(value, NumberStyles.Float, CultureInfo.CurrentCulture);
            return kind == 'm' ? number / MillimetresPerInch : kind == 'f' ? number * 12 : number;
        }

        private static bool TryParseFeetInches(string text, out double inches)
        {
            inches = 0;
            if (string.IsNullOrWhiteSpace(text)) return false;
            // Text with neither mark that parses as an invariant-culture number counts as feet:
            // "2.5" gives 30 inches. A negative number fails.
            if (text.IndexOf('\'') < 0 && text.IndexOf('"') < 0 && double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, out double feet))
            {
                inches = feet * 12;
                return feet >= 0;
            }
            // A fraction without marks, such as 1/2, reaches this pattern and reads as half an
            // inch. A lone double quote matches but captures no number, so it fails.
            Match match = FeetInches.Match(text);
            if (!match.Success || !(match.Groups["ft"].Success || match.Groups["in"].Success || match.Groups["num"].Success))
                return false;
            // The parts are summed: 30' 6 1/2" gives 360 + 6 + 0.5 = 366.5 inches.
            if (match.Groups["ft"].Success) inches += 12 * double.Parse(match.Groups["ft"].Value, CultureInfo.InvariantCulture);
            if (match.Groups["in"].Success) inches += double.Parse(match.Groups["in"].Value, CultureInfo.InvariantCulture);
            // den is captured only together with num, and its pattern excludes zero, so this
            // division is never by zero.
            if (match.Groups["num"].Success) inches += double.Parse(match.Groups["num"].Value) / double.Parse(match.Groups["den"].Value);
            return true;
        }

        /// <summary>
        /// The length is rounded to whole sixteenths, halves away from zero, then split at 192
        /// sixteenths per foot and 16 per inch, and the fraction is halved until odd. For 366.5
        /// inches: 5864 sixteenths, which is 30 feet with 104 left, so 6 inches and 8/16, reduced
        /// to 1/2.
        /// </summary>
        private static string FormatFeetInches(double inches)
        {
            long sixteenths = (long)Math.Round(inches * 16, MidpointRounding.AwayFromZero);
            long feet = sixteenths / 192, rest = sixteenths % 192;
            long whole = rest / 16, numerator = rest % 16, denominator = 16;
            while (numerator > 0 && numerator % 2 == 0) { numerator /= 2; denominator /= 2; }
            // When there are no whole inches, the whole-inch number is dropped unless the fraction
            // is also zero. So 0.25 inches gives 0' 1/4" and 96 inches gives 8' 0".
            string fraction = numerator == 0 ? "" : (whole > 0 ? " " : "") + numerator + "/" + denominator;
            return feet + "' " + (whole > 0 || numerator == 0 ? whole.ToString() : "") + fraction + "\"";
        }
    }

    /// <summary>Job files: the object graph written with the binary formatter.</summary>
    public class FileService : IFileService
    {
        /// <summary>
        /// Errors from File.OpenRead, such as a missing file, are not wrapped. Only failures inside
        /// the try, in deserializing or in casting the graph to T, become
        /// InvalidFileFormatException.
        /// </summary>
        public T OpenFile<T>(string path)
        {
            using (FileStream stream = File.OpenRead(path))
            {
                try
                {
                    return (T)new BinaryFormatter().Deserialize(stream);
                }
                catch (Exception ex)
                {
                    throw new InvalidFileFormatException(path + " is not a job file.", ex);
                }
            }
        }

        public void SaveFile<T>(T value, string path)
        {
            // File.Create replaces any existing file at the path.
            using (FileStream stream = File.Create(path))
                new BinaryFormatter().Serialize(stream, value);
        }
    }

    /// <summary>
    /// Adds items to the menu registered as the "MainMenu" site; an item is found by its id, kept
    /// as its Name. A click on an item executes the named command of the given work item.
    /// </summary>
    public class MenuBarService : IMenuBarService
    {
        public void AddMenuItem(MenuItemInfo menuItemInfo, WorkItem workItem)
        {
            ToolStripMenuItem item = Add(menuItemInfo, workItem);
            item.Image = menuItemInfo.MenuItemImage;
            // The command is looked up in the given work item, not the root, and the item's Click
            // event becomes its invoker.
            workItem.Commands[menuItemInfo.CommandName].AddInvoker(item, "Click");
        }

        /// <summary>
        /// A container item: it gets no image and no command invoker.
        /// </summary>
        public void AddParentMenuItem(ParentMenuItemInfo parentMenuItemInfo, WorkItem workItem) => Add(parentMenuItemInfo, workItem);

        private static ToolStripMenuItem Add(MenuItemInfo info, WorkItem workItem)
        {
            // The main menu always comes from the root work item's sites. Any other parent is
            // found by Name anywhere in the menu tree, and Single throws unless exactly one item
            // has that id.
            MenuStrip mainMenu = (MenuStrip)workItem.RootWorkItem.UIExtensionSites["MainMenu"];
            ToolStripItemCollection siblings = info.ParentId == "MainMenu" ? mainMenu.Items
                : ((ToolStripMenuItem)mainMenu.Items.Find(info.ParentId, true).Single()).DropDownItems;
            // By default the item goes at the end. BeforeItem takes precedence over AfterItem, and
            // the string indexer finds a sibling by its Name.
            int index = siblings.Count;
            if (info.BeforeItem != null) index = siblings.IndexOf(siblings[info.BeforeItem]);
            else if (info.AfterItem != null) index = siblings.IndexOf(siblings[info.AfterItem]) + 1;

            // Mono registers a shortcut only when the item goes into the menu with it.
            ToolStripMenuItem item = new ToolStripMenuItem(info.Text) { Name = info.Id, ShortcutKeys = (Keys)info.ShortcutKey };
            siblings.Insert(index, item);
            // The separator is inserted at the same index after the item, which pushes the item
            // down one place, so the separator ends up directly before it.
            if (info.SeparatorBefore)
                siblings.Insert(index, new ToolStripSeparator());
            return item;
        }
    }

    /// <summary>Keeps the life cycles of the program's entities.</summary>
    public class LifeCycleManager : ILifeCycleManager
    {
        private readonly List<ILifeCycle> _lifeCycles = new List<ILifeCycle>();

        public void RegisterLifeCycle(ILifeCycle lifeCycle) => _lifeCycles.Add(lifeCycle);
    }
}

namespace bribeLio.DesignCalculator.Infrastructure.Library.EntityTranslators
{
    /// <summary>Translates by the translator registered for exactly the source and target types.</summary>
    public class EntityTranslatorService : IEntityTranslatorService
    {
        /// <summary>
        /// Translators are searched in registration order, so when two accept the same pair of
        /// types, the first one registered wins.
        /// </summary>
        private readonly List<IEntityTranslator> _translators = new List<IEntityTranslator>();

        public void RegisterEntityTranslator(IEntityTranslator translator) => _translators.Add(translator);

        /// <summary>
        /// The match uses the source's runtime type, so source must not be null. The service passes
        /// itself to the translator, which lets a translator translate nested entities through the
        /// same registry.
        /// </summary>
        public TTarget Translate<TTarget>(object source)
        {
            IEntityTranslator translator = _translators.FirstOrDefault(t => t.CanTranslate(typeof(TTarget), source.GetType()))
                ?? throw new InvalidOperationException("No translator from " + source.GetType().FullName + " to " + typeof(TTarget).FullName);
            return (TTarget)translator.Translate(this, typeof(TTarget), source);
        }
    }

    /// <summary>Translates between one business type and one service type, both ways.</summary>
    public abstract class EntityMapperTranslator<TBusinessEntity, TServiceEntity> : IEntityTranslator
    {
        /// <summary>
        /// Types must be exactly equal in either direction, so a subclass of either type is not
        /// accepted.
        /// </summary>
        public bool CanTranslate(Type targetType, Type sourceType) =>
            (targetType == typeof(TBusinessEntity) && sourceType == typeof(TServiceEntity))
            || (targetType == typeof(TServiceEntity) && sourceType == typeof(TBusinessEntity));

        /// <summary>
        /// A target equal to the service type means business to service. Any other target is
        /// treated as service to business.
        /// </summary>
        public object Translate(IEntityTranslatorService service, Type targetType, object source) =>
            targetType == typeof(TServiceEntity)
                ? (object)BusinessToService(service, (TBusinessEntity)source)
                : ServiceToBusiness(service, (TServiceEntity)source);

        protected abstract TServiceEntity BusinessToService(IEntityTranslatorService service, TBusinessEntity value);

        protected abstract TBusinessEntity ServiceToBusiness(IEntityTranslatorService service, TServiceEntity value);
    }
}

namespace bribeLio.DesignCalculator.Infrastructure.Module.EntityLifeCycles
{
    /// <summary>The transitions of a life cycle: (state, trigger) to the next state.</summary>
    public class StateTransitionMap : Dictionary<Tuple<LifeCycleState, LifeCycleTrigger>, LifeCycleState>
    {
        /// <summary>
        /// Dictionary.Add throws when the same state and trigger pair is added twice, so each pair
        /// has one next state.
        /// </summary>
        public void Add(LifeCycleState from, LifeCycleTrigger trigger, LifeCycleState to) => Add(Tuple.Create(from, trigger), to);
    }

    /// <summary>
    /// The states an entity goes through. Once the work item is set, by the constructor or by
    /// injection, the derived class fills its activities and transitions and sets its first state.
    /// </summary>
    public abstract class LifeCycleBase<TEntity> : ILifeCycle
    {
        protected WorkItem workItem;
        protected LifeCycleState currentState;
        /// <summary>
        /// Field and property initializers run before any constructor body, so both maps exist when
        /// the hooks run.
        /// </summary>
        protected Dictionary<LifeCycleState, LifeCycleActivity> stateActivityMap = new Dictionary<LifeCycleState, LifeCycleActivity>();

        protected LifeCycleBase() { }

        /// <summary>
        /// The hooks run from the base constructor, before the body of the derived constructor.
        /// </summary>
        protected LifeCycleBase(WorkItem item) { WorkItem = item; }

        [ServiceDependency]
        public WorkItem WorkItem
        {
            // Every set runs the hooks again on the same maps, in this order, so the initial state
            // is set after both maps are filled.
            set
            {
                workItem = value;
                setActivities();
                setTransitions();
                setInitialState();
            }
        }

        public StateTransitionMap StateTransitionMap { get; set; } = new StateTransitionMap();

        public Dictionary<LifeCycleState, LifeCycleActivity> StateActivityMap
        {
            get { return stateActivityMap; }
            set { stateActivityMap = value; }
        }

        public abstract ILifeCycle Copy();
        protected abstract void setActivities();
        protected abstract void setTransitions();
        protected abstract void setInitialState();
    }
}
