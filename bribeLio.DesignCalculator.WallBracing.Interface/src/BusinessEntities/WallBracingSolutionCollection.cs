/*
 * List of candidate solutions with lookups by bracing method key and a derived list of distinct
 * methods.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace bribeLio.DesignCalculator.WallBracing.Interface.BusinessEntities
{
    [Serializable]
    public class WallBracingSolutionCollection : List<WallBracingSolution>
    {
        /// <summary>
        /// Shared state between GetSolutionsByMethod and its predicate; it must be set before
        /// FindAll runs, and it keeps the last requested method afterwards.
        /// </summary>
        protected BracingMethod requestedBracingMethod;

        public BracingMethodCollection SupportedMethods
        {
            get
            {
                return getAllSupportedMethods();
            }
        }

        /// <summary>
        /// Returns the first solution whose method key matches, or null when none does.
        /// </summary>
        public WallBracingSolution GetSolution(BracingMethodKey method)
        {
            WallBracingSolution solution = null;

            foreach(WallBracingSolution s in this )
            {
                if(s.Method.Key == method)
                {
                    solution = s;
                    break;
                }
            }

            return solution;
        }

        public WallBracingSolutionCollection GetSolutionsByMethod(BracingMethod method)
        {
            WallBracingSolutionCollection results = new WallBracingSolutionCollection();
            requestedBracingMethod = method;
            results.AddRange(FindAll(solutionsWithRequestedBracingMethod));
            return results;
        }

        /// <summary>
        /// Built fresh on each access, keeping the first solution's method object for each key in
        /// list order. For example, keys Method3, Method5, Method3 yield two entries.
        /// </summary>
        protected BracingMethodCollection getAllSupportedMethods()
        {
            BracingMethodCollection methods = new BracingMethodCollection();
            foreach (WallBracingSolution s in this)
            {
                if (!methods.Contains(s.Method))
                {
                    methods.Add(s.Method);
                }
            }
            return methods;
        }

        protected bool solutionsWithRequestedBracingMethod(WallBracingSolution solution)
        {
            return solution.Method.Key == requestedBracingMethod.Key;
        }
    }
}
