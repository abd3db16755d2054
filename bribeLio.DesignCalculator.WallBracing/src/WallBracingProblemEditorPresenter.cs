/*
 * Presenter behind the wall-bracing problem editor view, which it drives through the View
 * property. When the view is ready it fills every option list from enum values. It turns feet text
 * typed by the user into formatted feet and caps opening heights and wall lengths. It adds and
 * removes wall lines on the WorkItem's "Main Problem" entity, then announces the change through
 * the event broker. Because it also subscribes to that same change topic, its own publications
 * come back to refresh the view.
 */
#region

using System;
using bribeLio.DesignCalculator.Infrastructure.Interface;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;
using bribeLio.DesignCalculator.WallBracing.Interface;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.EventArgs;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.EventBroker;
using EventArgs=System.EventArgs;

#endregion

namespace bribeLio.DesignCalculator.WallBracing
    {
    public class WallBracingProblemEditorPresenter : Presenter<IWallBracingProblemEditor>
        {
        /// <summary>
        /// Backing delegate for OnActiveWallLineChanged; ActiveWallLineChanged reads it and raises
        /// it.
        /// </summary>
        private EventHandler<WallLineEventArgs> _OnActiveWallLineChanged;
        /// <summary>
        /// Injected by the Composite UI container. It must be set before CanParse or any of the
        /// Get...FormattedFeet methods run, since they all call it.
        /// </summary>
        [ServiceDependency]
        public IUnitOfMeasureService UomService
            {
            set { _UomService = value; }
            }

        protected IUnitOfMeasureService _UomService;

        /// <summary>
        /// Injected translator that converts between the view's bindable entities and the business
        /// entities. UpdateProblem, OnProblemChanged and the WallBracingProblemChanged subscription
        /// all use it.
        /// </summary>
        [ServiceDependency]
        public IEntityTranslatorService Translator
            {
            set { _Translator = value; }
            }

        protected IEntityTranslatorService _Translator;

        /// <summary>
        /// The base call runs first, so every option list is filled only once the view is ready to
        /// receive it.
        /// </summary>
        public override void OnViewReady()
            {
            base.OnViewReady();
            PopulateDefaultDatasources();
            }

        public bool CanParse(string text)
            {
            bool retValue = _UomService.CanParseFractionalFeet(text);
            return retValue;
            }

        /// <summary>
        /// Null or empty text gives null. Other text is converted from feet to inches and back, so
        /// the view gets the value in the service's own feet format rather than as typed.
        /// </summary>
        public string GetFormattedFeet(string text)
            {
            string retValue;
            if(text == null || text.Equals(string.Empty))
                {
                retValue = null;
                }
            else
                {
                string inches = _UomService.Convert(text, UOM.IMPERIALFEET, UOM.IMPERIALINCH);
                retValue = _UomService.Convert(inches, UOM.IMPERIALINCH, UOM.IMPERIALFEET);
                }
            return retValue;
            }

        /// <summary>
        /// The opening is compared with the wall height in inches and capped at it. For example, a
        /// 9 ft opening in an 8 ft wall gives back the 8 ft wall height. An opening no taller than
        /// the wall comes back only reformatted. Null or empty text gives null without reading
        /// wallHeight.
        /// </summary>
        public string GetMaxWallOpeningHeightFormattedFeet(string text, string wallHeight)
            {
            string retValue;
            if (text == null || text.Equals(string.Empty))
                {
                retValue = null;
                }
            else
                {
                
                string inches = _UomService.Convert(text, UOM.IMPERIALFEET, UOM.IMPERIALINCH);
                string wallHeightInches = _UomService.Convert(wallHeight, UOM.IMPERIALFEET, UOM.IMPERIALINCH);
                double openingInches = Convert.ToDouble(inches);
                double wallHeightInchesValue = Convert.ToDouble(wallHeightInches);
                if(openingInches > wallHeightInchesValue)
                    {
                    inches = wallHeightInches;
                    }
                retValue = _UomService.Convert(inches, UOM.IMPERIALINCH, UOM.IMPERIALFEET);
                }
            return retValue;
            }

        /// <summary>
        /// Wall length is capped at 960 inches. For example, 100 ft becomes 1200 inches, which
        /// exceeds 960, so the result is the service's feet form of 960 inches (80 ft). Null or
        /// empty text gives null.
        /// </summary>
        public string GetWallLengthFormattedFeet(string text)
            {
            string retValue;
            if (text == null || text.Equals(string.Empty))
                {
                retValue = null;
                }
            else
                {
                string inches = _UomService.Convert(text, UOM.IMPERIALFEET, UOM.IMPERIALINCH);
                double length = Convert.ToDouble(inches);
                if (length > 960)
                    {
                    inches = "960";
                    }
                retValue = _UomService.Convert(inches, UOM.IMPERIALINCH, UOM.IMPERIALFEET);
                }
            return retValue;
            }

        /// <summary>
        /// Fills every option list on the view. The Conditions list gets every
        /// ConditionSlashStoryKey here; the overload taking a category later replaces it with a
        /// filtered list.
        /// </summary>
        protected virtual void PopulateDefaultDatasources()
            {
            PopulateSeismicWindDesignCategoryDatasource();
            PopulateWallLineDimensionDatasource();
            PopulateWallHeightDatasource();
            PopulateWallLocationDatasource();
            PopulateConditionSlashStoryDatasource();
            PopulateAlternateBracingDatasource();
            PopulateSheathingDatasource();
            PopulateVeneerDatasource();
            }

        /// <summary>
        /// Each Populate method follows the same pattern. It wraps every value of its enum, in
        /// declaration order, in an item and assigns a new collection to the matching view
        /// property.
        /// </summary>
        protected virtual void PopulateSeismicWindDesignCategoryDatasource()
            {
            var datasource = new SeismicWindDesignCategoryCollection();
            foreach (SeismicWindDesignCategoryKey key in Enum.GetValues(typeof (SeismicWindDesignCategoryKey)))
                {
                var item = new SeismicWindDesignCategory(key);
                datasource.Add(item);
                }
            View.SeismicWindDesignCategories = datasource;
            }

        protected virtual void PopulateWallLineDimensionDatasource()
            {
            var datasource = new WallLineDimensionCollection();
            foreach (WallLineDimensionKey key in Enum.GetValues(typeof (WallLineDimensionKey)))
                {
                var item = new WallLineDimension(key);
                datasource.Add(item);
                }
            View.WallLineDimensions = datasource;
            }

        protected virtual void PopulateWallHeightDatasource()
            {
            var datasource = new WallHeightCollection();
            foreach (WallHeightKey key in Enum.GetValues(typeof (WallHeightKey)))
                {
                var item = new WallHeight(key);
                datasource.Add(item);
                }
            View.WallHeights = datasource;
            }

        protected virtual void PopulateWallLocationDatasource()
            {
            var datasource = new WallLocationCollection();
            foreach (WallLocationKey key in Enum.GetValues(typeof (WallLocationKey)))
                {
                var item = new WallLocation(key);
                datasource.Add(item);
                }
            View.WallLocations = datasource;
            }

        protected virtual void PopulateConditionSlashStoryDatasource()
            {
            var datasource = new ConditionSlashStoryCollection();
            foreach (ConditionSlashStoryKey key in Enum.GetValues(typeof (ConditionSlashStoryKey)))
                {
                var item = new ConditionSlashStory(key);
                datasource.Add(item);
                }
            View.Conditions = datasource;
            }

        protected virtual void PopulateAlternateBracingDatasource()
            {
            var datasource = new AlternateBracingCollection();
            foreach (AlternateBracingKey key in Enum.GetValues(typeof (AlternateBracingKey)))
                {
                var item = new AlternateBracing(key);
                datasource.Add(item);
                }
            View.AlternateBracingOptions = datasource;
            }

        /// <summary>
        /// Sheathing and veneer use the same yes/no enum, but each gets its own collection
        /// instance, so the two view lists never share one object.
        /// </summary>
        protected virtual void PopulateSheathingDatasource()
            {
            var datasource = new BooleanYesOrNoCollection();
            foreach (BooleanYesOrNoKey key in Enum.GetValues(typeof (BooleanYesOrNoKey)))
                {
                var item = new BooleanYesOrNo(key);
                datasource.Add(item);
                }
            View.SheathingOptions = datasource;
            }

        protected virtual void PopulateVeneerDatasource()
            {
            var datasource = new BooleanYesOrNoCollection();
            foreach (BooleanYesOrNoKey key in Enum.GetValues(typeof(BooleanYesOrNoKey)))
                {
                var item = new BooleanYesOrNo(key);
                datasource.Add(item);
                }
            View.VeneerOptions = datasource;
            }

        /// <summary>
        /// The new line is created through WorkItem.Items, so the WorkItem tracks it. It takes the
        /// seismic/wind category of the registered "Main Problem", which must already exist. The
        /// change event names the new line as active, so the view selects it after refreshing.
        /// </summary>
        public virtual void AddNewWallLine()
            {
            var newWallLine = WorkItem.Items.AddNew<WallLine>();
            var args = new WallBracingProblemEventArgs();
            args.Problem = WorkItem.Items.Get<WallBracingProblem>(Constants.EntityNames.MainProblem);
            newWallLine.SeismicWindDesignCategory = args.Problem.SeismicWindDesignCategory;
            args.Problem.WallLines.Add(newWallLine);
            args.ActiveWallLine = newWallLine;
            OnWallBracingProblemChanged(args);
            }

        /// <summary>
        /// The index found in the view's bindable list is used to find the business line at the
        /// same position. This relies on both lists holding their lines in the same order. The line
        /// is removed from both the WorkItem and the problem.
        /// </summary>
        public virtual void RemoveWallLine(BindableWallLine WallLineToRemove)
            {
            int wallRemovedIndex = View.WallBracingProblem.WallLines.IndexOf(WallLineToRemove);
            WallBracingProblem problem = WorkItem.Items.Get<WallBracingProblem>(Constants.EntityNames.MainProblem);
            WallLine line = problem.WallLines[wallRemovedIndex];
            WorkItem.Items.Remove(line);
            problem.WallLines.Remove(line);
            // If the last line was removed, a fresh line is added, so the problem keeps at least
            // one wall line.
            if(problem.WallLines.Count == 0)
                {
                problem.WallLines.Add(WorkItem.Items.AddNew<WallLine>());
                }
            // Selection moves to the line before the removed one. Removing index 2 selects index
            // 1; removing index 0 gives -1, which is raised back to 0.
            int newSelectedWallLine = wallRemovedIndex - 1;
            if(newSelectedWallLine == -1)
                {
                newSelectedWallLine++;
                }
            var args = new WallBracingProblemEventArgs();
            args.Problem = problem;
            args.ActiveWallLine = problem.WallLines[newSelectedWallLine];
            OnWallBracingProblemChanged(args);
            }

        /// <summary>
        /// This overload always requests the picture named "WallLineCenter".
        /// </summary>
        public virtual void ShowImage(WallLineDimension dimension)
            {
            var args = new EnumValueEventArgs();
            args.EnumValue = "WallLineCenter";
            _onShowPictureRequest(this, args);
            }

        /// <summary>
        /// The alternate bracing key's enum name is used as the picture identifier.
        /// </summary>
        public virtual void ShowImage(AlternateBracing alternateBracing)
            {
            var args = new EnumValueEventArgs();
            args.EnumValue = alternateBracing.Key.ToString();
            _onShowPictureRequest(this, args);
            }

        /// <summary>
        /// The translated copy is applied to the registered "Main Problem" instance in place, so
        /// the WorkItem keeps the same object. No event is published here.
        /// </summary>
        public virtual void UpdateProblem(BindableWallBracingProblem bindableProblem)
            {
            var problem = (WallBracingProblem) WorkItem.Items.Get(Constants.EntityNames.MainProblem);
            problem.SetToProblem(_Translator.Translate<WallBracingProblem>(bindableProblem));
            }

        /// <summary>
        /// Cripple walls appear only when the selected category is D2. For example, with category D2
        /// the list holds every condition; with any other category cripple walls are left out.
        /// </summary>
        public virtual void PopulateConditionSlashStoryDatasource(SeismicWindDesignCategory seismicWindDesignCategory)
            {
            ConditionSlashStoryCollection datasource = new ConditionSlashStoryCollection();
            foreach (ConditionSlashStoryKey key in Enum.GetValues(typeof(ConditionSlashStoryKey)))
                {
                var item = new ConditionSlashStory(key);
                if(item.Key != ConditionSlashStoryKey.CrippleWalls || seismicWindDesignCategory.Key == SeismicWindDesignCategoryKey.D2orWind_LT_110mph)
                    {
                    datasource.Add(item);
                    }
                }
            View.Conditions = datasource;
            }

        /// <summary>
        /// Publishes a translated copy of the view's problem to ProblemChanged subscribers. It does
        /// not touch the WorkItem's "Main Problem".
        /// </summary>
        public void OnProblemChanged(BindableWallBracingProblem bindableProblem)
            {
            WallBracingProblem problem = _Translator.Translate<WallBracingProblem>(bindableProblem);
            var args = new ProblemChangedEventArgs();
            args.Problem = problem;
            OnProblemChanged(args);
            }

        public void OnCloseView()
            {
            CloseView();
            }

        #region Event Publications

        #region OnActiveWallLineChanged

        /// <summary>
        /// Published through the Composite UI event broker to subscribers of this topic within the
        /// presenter's WorkItem.
        /// </summary>
        [EventPublication("topic://WallBracing/SelectedWallLineChanged", PublicationScope.WorkItem)]
        public event EventHandler<WallLineEventArgs> OnActiveWallLineChanged
            {
            add { _OnActiveWallLineChanged += value; }
            remove { _OnActiveWallLineChanged -= value; }
            }

        /// <summary>
        /// Event publisher to notify subscribers of a OnActiveWallLineChanged being changed.
        /// </summary>
        public void ActiveWallLineChanged(BindableWallLine wallLine)
            {
            // The handler is copied to a local first, so a subscriber removed between the null
            // check and the call cannot cause a null invocation.
            EventHandler<WallLineEventArgs> handler = _OnActiveWallLineChanged;
            if (handler == null) {return;}
            var args = new WallLineEventArgs();
            // The passed bindable line must be castable to WallLine, or the cast throws before any
            // subscriber is called.
            args.WallLine = wallLine;
            handler(this, args);
            }
        #endregion

        #region ShowPictureRequest
        private EventHandler<EnumValueEventArgs> _onShowPictureRequest;
        /// <summary>
        /// Subscribers must use this exact topic string, which is written in a different form from
        /// the one used for the active-line topic.
        /// </summary>
        [EventPublication("topic//WallBracing//ShowPicture", PublicationScope.WorkItem)]
        public event EventHandler<EnumValueEventArgs> ShowPicture
            {
            add { _onShowPictureRequest += value; }
            remove { _onShowPictureRequest -= value; }
            }
        #endregion

        #region WallBracingProblemChanged
        private EventHandler<WallBracingProblemEventArgs> _onWallBracingProblemChanged;
        /// <summary>
        /// The presenter subscribes to this topic itself, below. AddNewWallLine and RemoveWallLine
        /// therefore end with the view being refreshed through the event broker.
        /// </summary>
        [EventPublication("WallBracingProblemChanged", PublicationScope.WorkItem)]
        public event EventHandler<WallBracingProblemEventArgs> WallBracingProblemChanged
            {
            add { _onWallBracingProblemChanged += value; }
            remove { _onWallBracingProblemChanged -= value; }
            }

        /// <summary>
        /// Raises the event only when something is attached. It shares its name with the public
        /// subscription handler below and differs from it only in parameters.
        /// </summary>
        protected virtual void OnWallBracingProblemChanged(WallBracingProblemEventArgs eventArgs)
            {
            if (_onWallBracingProblemChanged != null)
                {
                _onWallBracingProblemChanged(this, eventArgs);
                }
            }
        #endregion

        #region ProblemChanged
        private EventHandler<ProblemChangedEventArgs> _onProblemChanged;
        [EventPublication("ProblemChanged", PublicationScope.WorkItem)]
        public event EventHandler<ProblemChangedEventArgs> ProblemChanged
            {
            add { _onProblemChanged += value; }
            remove { _onProblemChanged -= value; }
            }

        protected virtual void OnProblemChanged(ProblemChangedEventArgs eventArgs)
            {
            if (_onProblemChanged != null)
                {
                _onProblemChanged(this, eventArgs);
                }
            }
        #endregion
        #endregion

        #region Event Subscriptions
        #region OnSolutionSelected
        /// <summary>
        /// Runs on the user interface thread, so the view can be updated directly whichever thread
        /// published the selection.
        /// </summary>
        [EventSubscription("SolutionSelected", ThreadOption.UserInterface)]
        public void OnSolutionSelected(object sender, SolutionSelectedEventArgs eventArgs)
            {
            View.SetSelectedSolution(eventArgs.SelectedSolution);
            }
        #endregion

        #region OnWallBracingProblemChanged
        [EventSubscription("WallBracingProblemChanged", ThreadOption.UserInterface)]
        public void OnWallBracingProblemChanged(object sender, WallBracingProblemEventArgs eventArgs)
            {
            // The business problem is translated to a bindable copy for the view. The active
            // line's position in the business list picks the row to select, and it defaults to the
            // first line when no line is named.
            var problems = _Translator.Translate<BindableWallBracingProblem>(eventArgs.Problem);
            int wallLineIndex;
            if (eventArgs.ActiveWallLine == null)
                {
                wallLineIndex = 0;
                }
            else
                {
                wallLineIndex = eventArgs.Problem.WallLines.IndexOf(eventArgs.ActiveWallLine);
                }
            
            View.Refresh(problems, wallLineIndex);
            }
        #endregion

        #region OnWallBracingProblemSaved
        /// <summary>
        /// Marks the view as saved whenever a save is announced on this topic; the event arguments
        /// are not read.
        /// </summary>
        [EventSubscription("WallBracingProblemSaved", ThreadOption.UserInterface)]
        public void OnWallBracingProblemSaved(object sender, EventArgs eventArgs)
            {
            View.SetProblemState_Saved();
            }
        #endregion
        #endregion
        }
    }
