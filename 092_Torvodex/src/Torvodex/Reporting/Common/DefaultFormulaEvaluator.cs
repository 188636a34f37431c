/*
 * Implements IFormulaEvaluator as a pass-through. Each method returns its input unchanged, the
 * same list instance for lists, and the context is never read.
 */
using System.Collections.Generic;

namespace Torvodex.Reporting.Common
{
    internal class DefaultFormulaEvaluator : IFormulaEvaluator
    {
        public string Calculate(string formula, IContextObject context)
        {
            return formula;
        }

        public List<string> Calculate(List<string> formulas, IContextObject context)
        {
            return formulas;
        }

        /// <summary>
        /// Leaves objectSelections untouched.
        /// </summary>
        public void PrepareSelections(IContextObject context, Dictionary<string, string> objectSelections)
        {
            return;
        }

        public object FixVariablesInList(object list, IContextObject context)
        {
            return list;
        }
    }
}
