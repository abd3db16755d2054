/*
 * The services the modules ask the root work item for, with the types they pass.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using Microsoft.Practices.CompositeUI;

namespace bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities
{
    /// <summary>A menu item: where it goes, its look, and the command a click runs.</summary>
    public class MenuItemInfo
    {
        public MenuItemInfo(string id, string text, string parentId, string commandName)
        {
            Id = id;
            Text = text;
            ParentId = parentId;
            CommandName = commandName;
        }

        public string Id { get; }
        public string Text { get; }
        public string ParentId { get; }
        public string CommandName { get; }
        /// <summary>The id of the item this one goes before; AfterItem likewise. Neither: last.</summary>
        public string BeforeItem { get; set; }
        public string AfterItem { get; set; }
        public Shortcut ShortcutKey { get; set; }
        public Image MenuItemImage { get; set; }
        public bool SeparatorBefore { get; set; }
    }

    /// <summary>A menu that holds items, such as Help in the main menu.</summary>
    public class ParentMenuItemInfo : MenuItemInfo
    {
        public ParentMenuItemInfo(string id, string text, string parentId) : base(id, text, parentId, null) { }
    }

    public enum LifeCycleState { Start, Loaded, Dirty, Saved, Destroyed }

    public enum LifeCycleTrigger { Load, Modify, Save, Destroy }

    public interface ILifeCycle
    {
    }

    /// <summary>What a life cycle does on entering a state: the event it names.</summary>
    public class LifeCycleActivity
    {
        private string eventName;

        public void SetEventName(string eventName) { this.eventName = eventName; }
    }
}

namespace bribeLio.DesignCalculator.Infrastructure.Interface.Services
{
    /// <summary>
    /// Units of measure; each name has one meaning. Lengths in the business entities are
    /// millimetres. Numbers are written and read in the current culture; feet and inches text
    /// reads like 30' 6 1/2".
    /// </summary>
    public enum UOM
    {
        // millimetres, a number
        INTERNAL, MM, Millimeter, Millimeters, Metric,
        // inches, a number
        Inch, DecimalInch, IMPERIALINCH,
        // feet, a number
        Feet, DecimalFeet,
        // feet and inches text, to the sixteenth of an inch
        FeetInches, IMPERIALFEET, FtInPrime16, FractionalFeet, Imperial,
    }

    public interface IUnitOfMeasureService
    {
        /// <summary>Converts a length from one unit to another; FormatException for text that is no length.</summary>
        string Convert(string value, UOM from, UOM to);

        /// <summary>Whether the text reads as feet and inches.</summary>
        bool CanParseFractionalFeet(string text);
    }

    public interface IEntityTranslator
    {
        bool CanTranslate(Type targetType, Type sourceType);
        object Translate(IEntityTranslatorService service, Type targetType, object source);
    }

    public interface IEntityTranslatorService
    {
        void RegisterEntityTranslator(IEntityTranslator translator);
        TTarget Translate<TTarget>(object source);
    }

    public interface IFileService
    {
        /// <summary>Reads a job file; InvalidFileFormatException for a file in another format.</summary>
        T OpenFile<T>(string path);
        void SaveFile<T>(T value, string path);
    }

    public interface IMenuBarService
    {
        void AddMenuItem(MenuItemInfo menuItemInfo, WorkItem workItem);
        void AddParentMenuItem(ParentMenuItemInfo parentMenuItemInfo, WorkItem workItem);
    }

    public interface ILifeCycleManager
    {
        void RegisterLifeCycle(ILifeCycle lifeCycle);
    }
}
