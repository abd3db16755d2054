/*
 * Formats millimetre lengths as decimal or fractional feet for a wall line panel, and copies each
 * solution from the solution-changed topic into the view's Solution property. The calculator and
 * unit-of-measure services are injected through set-only properties. Every conversion goes through
 * uomService, so it must be injected before any conversion method is called.
 */
using System;
using System.Collections.Generic;
using System.Text;
using bribeLio.DesignCalculator.Infrastructure.Interface;
using bribeLio.DesignCalculator.Infrastructure.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities;
using bribeLio.DesignCalculator.WallBracing.Interface.Services;
using Microsoft.Practices.CompositeUI;
using Microsoft.Practices.CompositeUI.EventBroker;
using bribeLio.DesignCalculator.Infrastructure.Interface.Services;

namespace bribeLio.DesignCalculator.WallBracing.Views.UserControls.WallLineView
{
    public class WallLinePanelPresenter : Presenter<IWallLinePanel>
    {
        /// <summary>
        /// Filled by the ServiceDependency setters below when the presenter is built; with no
        /// getters, only this class and subclasses can read these services.
        /// </summary>
        protected IWallBracingCalculatorService calculatorService;
        protected IUnitOfMeasureService uomService;

        [ServiceDependency]
        public IWallBracingCalculatorService CalculatorService
        {
            set
            {
                this.calculatorService = value;
            }
        }

        [ServiceDependency]
        public IUnitOfMeasureService UomService
        {
            set
            {
                this.uomService = value;
            }
        }

        public void OnCloseView()
        {
            base.CloseView();
        }

        /// <summary>
        /// Returns the service's fractional-feet text; a result starting with "0' ", such as "0' 6
        /// 1/2\"", is cut to "6 1/2\"".
        /// </summary>
        public string ConvertMillimetersToFractionalFeet(double length)
        {

            string fractionalFeet = this.uomService.Convert(length.ToString(), UOM.Millimeters, UOM.FractionalFeet);

            // values below one foot come back with a leading "0' "; drop it
            if (fractionalFeet.Substring(0, 3).Equals("0' "))
                fractionalFeet = fractionalFeet.Remove(0, 3);

            return fractionalFeet; 
        }

        /// <summary>
        /// Unlike the fractional form, the decimal-feet text is returned exactly as the service
        /// gives it.
        /// </summary>
        public string ConvertMillimetersToDecimalFeet(double length)
        {
            return this.uomService.Convert(length.ToString(), UOM.Millimeters, UOM.DecimalFeet);
        }

        protected double CovertFeetToMillimeter(double length)
        {
            return Convert.ToDouble(this.uomService.Convert(length.ToString(), UOM.DecimalFeet, UOM.Millimeters));
        }

        #region Event Handling Methods

        /// <summary>
        /// No ThreadOption is given, so the handler runs on the publisher's thread.
        /// </summary>
        [EventSubscription("topic://WallBraing/SolutionChanged")]
        public void SolutionChanged(
            object seder,
            EventArgs<WallBracingSolution> solutionEvent)
        {
            this.View.Solution = solutionEvent.Data;
        }

        #endregion
    }
}
