/*
 * Builds Revit element queries and single-rule parameter filters. Each of the three collector
 * methods opens a FilteredElementCollector on the document and narrows it by class, by category or
 * by both. It then keeps either element types or placed instances, depending on isElementType, and
 * copies the matches into a list before disposing the collector. The CreateSimpleParameterFilter
 * overloads each wrap one rule on a built-in parameter into an ElementParameterFilter, which
 * callers can then pass to a collector's WherePasses.
 */
using Autodesk.Revit.DB;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;

namespace Wellalor.RevitUtilities
{
    /// <summary>
    /// These two attributes mark the class as a Visual Basic module, so VB code can call its static
    /// members without the class name.
    /// </summary>
    [HideModuleName]
    [StandardModule]
    public sealed class ElementFilterHelper
    {
        /// <summary>
        /// With isElementType true this returns element types of the given class, such as wall
        /// types; with false it returns placed instances. ToElements copies the matches into a list
        /// first, so the result is still usable after the collector is disposed.
        /// </summary>
        public static List<Element> GetElementsByType(Document revitdoc, Type type, bool isElementType)
        {
            FilteredElementCollector filteredElementCollector = new FilteredElementCollector(revitdoc);
            List<Element> result;
            try
            {
                bool flag = isElementType;
                if (flag)
                {
                    // The early return still runs the finally block, so the collector is disposed
                    // on both branches and also when the query throws.
                    result = (List<Element>)filteredElementCollector.OfClass(type).WhereElementIsElementType().ToElements();
                    return result;
                }
                result = (List<Element>)filteredElementCollector.OfClass(type).WhereElementIsNotElementType().ToElements();
            }
            finally
            {
                if (filteredElementCollector != null)
                {
                    ((IDisposable)filteredElementCollector).Dispose();
                }
            }
            return result;
        }
        /// <summary>
        /// Works like GetElementsByType, but filters on a built-in category instead of a class.
        /// </summary>
        public static List<Element> GetElementsByCategory(Document revitdoc, BuiltInCategory category, bool isElementType)
        {
            FilteredElementCollector filteredElementCollector = new FilteredElementCollector(revitdoc);
            List<Element> result;
            try
            {
                bool flag = isElementType;
                if (flag)
                {
                    result = (List<Element>)filteredElementCollector.OfCategory(category).WhereElementIsElementType().ToElements();
                    return result;
                }
                result = (List<Element>)filteredElementCollector.OfCategory(category).WhereElementIsNotElementType().ToElements();
            }
            finally
            {
                if (filteredElementCollector != null)
                {
                    ((IDisposable)filteredElementCollector).Dispose();
                }
            }
            return result;
        }
        /// <summary>
        /// Applies the class and category filters together, so an element must match both; for
        /// example, FamilyInstance with the doors category yields only door instances.
        /// </summary>
        public static List<Element> GetElementsByTypeAndCategory(Document revitdoc, Type type, BuiltInCategory category, bool isElementType)
        {
            FilteredElementCollector filteredElementCollector = new FilteredElementCollector(revitdoc);
            List<Element> result;
            try
            {
                bool flag = isElementType;
                if (flag)
                {
                    result = (List<Element>)filteredElementCollector.OfClass(type).OfCategory(category).WhereElementIsElementType().ToElements();
                    return result;
                }
                result = (List<Element>)filteredElementCollector.OfClass(type).OfCategory(category).WhereElementIsNotElementType().ToElements();
            }
            finally
            {
                if (filteredElementCollector != null)
                {
                    ((IDisposable)filteredElementCollector).Dispose();
                }
            }
            return result;
        }
        public static ElementParameterFilter CreateSimpleParameterFilter(BuiltInParameter param, ElementId value)
        {
            // new ElementId(param) turns the built-in parameter enum into the id that the value
            // provider reads from each element.
            ParameterValueProvider parameterValueProvider = new ParameterValueProvider(new ElementId(param));
            // Paired with an ElementId rule, the numeric-equals evaluator compares ids, so the
            // filter keeps elements whose parameter refers to exactly value.
            FilterNumericEquals filterNumericEquals = new FilterNumericEquals();
            FilterRule filterRule = new FilterElementIdRule(parameterValueProvider, filterNumericEquals, value);
            return new ElementParameterFilter(filterRule);
        }
        public static ElementParameterFilter CreateSimpleParameterFilter(BuiltInParameter param, string value, FilterStringRuleEvaluator evaluator)
        {
            // The evaluator decides how the parameter's string is compared with value, for example
            // equals, contains or begins with.
            FilterRule rule = new FilterStringRule(new ParameterValueProvider(new ElementId(param)), evaluator, value);
            return new ElementParameterFilter(rule);
        }
        public static ElementParameterFilter CreateSimpleParameterFilter(BuiltInParameter param, int value, FilterNumericRuleEvaluator evaluator)
        {
            FilterRule rule = new FilterIntegerRule(new ParameterValueProvider(new ElementId(param)), evaluator, value);
            return new ElementParameterFilter(rule);
        }
        /// <summary>
        /// epsilon is the tolerance for the comparison; with the default 1E-09, a stored
        /// 3.0000000001 counts as equal to 3.0.
        /// </summary>
        public static ElementParameterFilter CreateSimpleParameterFilter(BuiltInParameter param, double value, FilterNumericRuleEvaluator evaluator, double epsilon = 1E-09)
        {
            FilterRule rule = new FilterDoubleRule(new ParameterValueProvider(new ElementId(param)), evaluator, value, epsilon);
            return new ElementParameterFilter(rule);
        }
    }
}
