/*
 * Turns a Revit ViewSchedule into a Table whose datasource, columns, filters, sort/group settings
 * and grand total flags copy the schedule's definition. Create first picks an element collection
 * as the datasource: from the view for key schedules, a material collection for material takeoffs,
 * or a category-based collection otherwise. It then maps each schedule field to an ObjectAttribute
 * through GetAttributeFromField and wraps it in a TableColumn whose ID is the field id. That
 * shared id lets later filter and sort/group conversion find their columns through
 * FindColumnFromFieldID. Fields and filters that can't be converted are reported as text through
 * the messages argument.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Microsoft.VisualBasic.CompilerServices;
using Wellalor.Tables.Data;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.My;
using RevitApp = Autodesk.Revit.ApplicationServices;

namespace Wellalor.Tables.RevitAddin.Data
{
    /// <summary>
    /// Create a table from a ViewSchedule.
    /// </summary>
    public class ViewScheduleUtils
    {
        /// <summary>
        /// Parameters read from the view in Create to copy its phase and phase filter into the
        /// datasource's filter data.
        /// </summary>
        private const BuiltInParameter ViewPhaseParameter = (BuiltInParameter)(-1012102);
        private const BuiltInParameter ViewPhaseFilterParameter = (BuiltInParameter)(-1012103);

        /// <summary>
        /// Material-related built-in parameters checked in GetAttributeFromField: the alias is
        /// rewritten to MaterialParameter, while volume and area become special parameters instead
        /// of being looked up.
        /// </summary>
        private const BuiltInParameter MaterialParameterAlias = (BuiltInParameter)(-1140363);
        private const BuiltInParameter MaterialParameter = (BuiltInParameter)(-1140362);
        private const BuiltInParameter MaterialVolumeParameter = (BuiltInParameter)(-1140361);
        private const BuiltInParameter MaterialAreaParameter = (BuiltInParameter)(-1140360);

        /// <summary>
        /// Field types cast from integers so they can serve as case labels in
        /// GetAttributeFromField, where each one selects an AttributeSource.
        /// </summary>
        private const ScheduleFieldType FormulaFieldType = (ScheduleFieldType)4;
        private const ScheduleFieldType FromRoomFieldType = (ScheduleFieldType)7;
        private const ScheduleFieldType ToRoomFieldType = (ScheduleFieldType)8;
        private const ScheduleFieldType ProjectInfoFieldType = (ScheduleFieldType)9;
        private const ScheduleFieldType MaterialFieldType = (ScheduleFieldType)10;
        private const ScheduleFieldType MaterialQuantityFieldType = (ScheduleFieldType)11;
        private const ScheduleFieldType LinkInstanceFieldType = (ScheduleFieldType)12;
        private const ScheduleFieldType AnalyticalFieldType = (ScheduleFieldType)16;
        private const ScheduleFieldType CategoryFieldType = (ScheduleFieldType)17;

        /// <summary>
        /// Display types cast from integers so GetColumnFromField can map them to a
        /// CalculationType.
        /// </summary>
        private const ScheduleFieldDisplayType SummaryDisplayType = (ScheduleFieldDisplayType)2;
        private const ScheduleFieldDisplayType MinDisplayType = (ScheduleFieldDisplayType)4;
        private const ScheduleFieldDisplayType MaxDisplayType = (ScheduleFieldDisplayType)3;

        /// <summary>
        /// Create a new Table from the ViewSchedule.
        /// </summary>
        /// <param name="vs">The view schedule.</param>
        /// <param name="messages">Receives the messages about fields and filters that couldn't be imported.</param>
        /// <returns>The new table, or null if no column could be created.</returns>
        public static Table Create(Autodesk.Revit.DB.ViewSchedule vs, ref string messages)
        {
            //First see if we are dealing with a key schedule (since they are a bit special).
            System.Text.StringBuilder message = new System.Text.StringBuilder();
            // Each of the branches below assigns ds, and the rest of Create reads it
            // unconditionally.
            ElementCollection ds = null;
            // Key schedules take their collection from the view itself and skip the link and phase
            // settings that the other branches copy.
            if (vs.Definition.IsKeySchedule)
            {
                ds = ElementCollection.Create(vs);
            }
            else
            {
                if (vs.Definition.IsMaterialTakeoff)
                {
                    // The list stays empty when the takeoff has no single category, so
                    // ElementMaterialCollection.Create then gets no category at all.
                    var categories = new List<BuiltInCategory>();
                    if (vs.Definition.CategoryId != ElementId.InvalidElementId)
                    {
                        // The category id's value is cast directly to BuiltInCategory.
                        categories.Add((BuiltInCategory)vs.Definition.CategoryId.GetValue());
                    }
                    ds = ElementMaterialCollection.Create(categories);
                }
                else if (vs.Definition.CategoryId != ElementId.InvalidElementId)
                {
                    // A schedule bound to one category gets a collection for that category alone.
                    ds = ElementCollection.Create((BuiltInCategory)vs.Definition.CategoryId.GetValue(), false);
                }
                else
                {
                    // With no schedule category, the categories come from the elements the view
                    // shows, with Distinct so that each category is passed only once.
                    var elListInView = vs.Document.GetElements(vs)
                                        .Select(x => (BuiltInCategory)x.Category.GetBuiltinCategory())
                                        .Distinct().ToList();

                    ds = ElementCollection.Create(elListInView, false);
                }

                // These settings are copied only for non-key schedules; key schedules keep
                // whatever defaults ElementCollection.Create gives them.
                ds.FilterData.IncludeLinkedElement = vs.Definition.IncludeLinkedFiles;
                // The phase is stored by its display string, not by element id.
                ds.FilterData.PhaseName = ((Autodesk.Revit.DB.Element)vs).get_Parameter(ViewPhaseParameter).AsValueString();
                Parameter parameter2 = ((Autodesk.Revit.DB.Element)vs).get_Parameter(ViewPhaseFilterParameter);

                // A phase filter name is set only when the view parameter points at a real
                // element; otherwise it is cleared to null.
                if (parameter2.AsElementId() != null && !(parameter2.AsElementId() == ElementId.InvalidElementId))
                {
                    ds.FilterData.PhasFilterName = System.Convert.ToString(parameter2.AsValueString());
                }
                else
                {
                    ds.FilterData.PhasFilterName = null;
                }
            }
            //Get all available attributes that could match fields in the ViewSchedule.
            List<ObjectAttribute> allAttributes = ds.GetAvailableAttributes();
            //Create the table.
            Table table = new Table()
            {
                Caption = vs.Name,
                Datasource = (Datasource)ds
            };
            // Collects every field that produced no column, so they can be listed together in the
            // message.
            List<ScheduleField> unimportedFields = new List<ScheduleField>();
            // With zero fields, lastFieldIndex is -1 and the loop doesn't run. Every field then stays
            // unimported and Create returns null.
            int lastFieldIndex = checked(vs.Definition.GetFieldCount() - 1);
            // Fields are read by index from 0 up to GetFieldCount() - 1, which keeps the columns
            // in schedule order.
            int i = 0;
            for (; i <= lastFieldIndex; i++)
            {
                var scheduleField = vs.Definition.GetField(i);
                // A null column means no attribute matched the field, for example an unsupported
                // field type.
                TableColumn tableColumn = GetColumnFromField(vs.Document, allAttributes, scheduleField);
                if (tableColumn != null)
                {
                    table.Columns.Add(tableColumn, false);
                }
                else
                {
                    // Unimported fields are only reported; the rest of the table is still built
                    // from the fields that did convert.
                    unimportedFields.Add(scheduleField);
                }
            }
            //If there are fields that couldn't be imported, log a message about it.
            if (unimportedFields.Count > 0)
            {
                // Two resource lines head the list, then each field adds a line of its name and
                // field type, e.g. a field named Area of type Instance gives "Area (Instance)".
                message.AppendLine(Wellalor.Tables.RevitAddin.My.Resources.Resources.ViewScheduleUtils_R001);
                message.AppendLine(Wellalor.Tables.RevitAddin.My.Resources.Resources.ViewScheduleUtils_R002);

                foreach (var item in unimportedFields)
                {
                    message.AppendLine($"{item.GetName()} ({item.FieldType})");
                }
            }
            //Check to see if there are any columns.
            if (table.Columns.Count == 0)
            {
                // messages is filled before the null return so the caller can still show why
                // nothing was imported.
                messages = message.ToString();
                return null;
            }
            //If we have at least 1 column, add the key column as the first column.
            table.AddKeyColumn(false);
            //Create the filters.
            List<SmartObjectFilter> filters = new List<SmartObjectFilter>();
            // The enumerator is disposed in the finally block, so it is released even if
            // converting a filter throws.
            var enumerator = vs.Definition.GetFilters().GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    ScheduleFilter scheduleFilter = enumerator.Current;
                    // The filter's field is looked up to get its id for the column search and its
                    // name for error messages.
                    var schedulefiled = vs.Definition.GetField(scheduleFilter.FieldId);
                    // This finds a column only because GetColumnFromField set each column's ID to
                    // its field's integer id.
                    var colFromFieldId = FindColumnFromFieldID(table, schedulefiled.FieldId);
                    var tableColumn = colFromFieldId;
                    // A filter on a field that produced no column is dropped without a message.
                    if (tableColumn != null)
                    {
                        AttributeFilter attributeFilter = new AttributeFilter();
                        // The filter works on the column's bound attribute, i.e. the clone built
                        // for this table in GetAttributeFromField.
                        var objectAttribute = tableColumn.BoundAttribute;
                        attributeFilter.ObjAttribute = objectAttribute;
                        // Each negated schedule operator maps to its positive counterpart with
                        // Inverted set, e.g. NotBeginsWith becomes Begins with Inverted = true.
                        switch (scheduleFilter.FilterType)
                        {
                            case ScheduleFilterType.HasParameter:
                                attributeFilter.FilterType = AttributeFilterType.HasParameter;
                                break;
                            case ScheduleFilterType.Equal:
                                attributeFilter.FilterType = AttributeFilterType.Equal;
                                break;
                            case ScheduleFilterType.NotEqual:
                                attributeFilter.FilterType = AttributeFilterType.Equal;
                                attributeFilter.Inverted = true;
                                break;
                            case ScheduleFilterType.GreaterThan:
                                attributeFilter.FilterType = AttributeFilterType.GreaterThan;
                                break;
                            case ScheduleFilterType.GreaterThanOrEqual:
                                attributeFilter.FilterType = AttributeFilterType.GreaterOrEqual;
                                break;
                            case ScheduleFilterType.LessThan:
                                attributeFilter.FilterType = AttributeFilterType.LessThan;
                                break;
                            case ScheduleFilterType.LessThanOrEqual:
                                attributeFilter.FilterType = AttributeFilterType.LessOrEqual;
                                break;
                            case ScheduleFilterType.Contains:
                                attributeFilter.FilterType = AttributeFilterType.Contains;
                                break;
                            case ScheduleFilterType.NotContains:
                                attributeFilter.FilterType = AttributeFilterType.Contains;
                                attributeFilter.Inverted = true;
                                break;
                            case ScheduleFilterType.BeginsWith:
                                attributeFilter.FilterType = AttributeFilterType.Begins;
                                break;
                            case ScheduleFilterType.NotBeginsWith:
                                attributeFilter.FilterType = AttributeFilterType.Begins;
                                attributeFilter.Inverted = true;
                                break;
                            case ScheduleFilterType.EndsWith:
                                attributeFilter.FilterType = AttributeFilterType.Ends;
                                break;
                            case ScheduleFilterType.NotEndsWith:
                                attributeFilter.FilterType = AttributeFilterType.Ends;
                                attributeFilter.Inverted = true;
                                break;
                            // Any other filter type jumps to the next filter, so it is skipped
                            // without a message.
                            default:
                                continue;
                        }
                        // The value kind is tested in the order double, integer, string, element
                        // id, and the type of CheckValue follows whichever matches first.
                        if (scheduleFilter.IsDoubleValue)
                        {
                            attributeFilter.CheckValue = System.Convert.ToDouble(scheduleFilter.GetDoubleValue());
                        }
                        else if (scheduleFilter.IsIntegerValue)
                        {
                            int integerValue = scheduleFilter.GetIntegerValue();
                            // For boolean attributes the integer becomes a bool: 0 gives false and
                            // any other value, e.g. 1, gives true.
                            if (objectAttribute.GetAttributeType() == typeof(bool))
                            {
                                attributeFilter.CheckValue = integerValue != 0;
                            }
                            else
                            {
                                attributeFilter.CheckValue = System.Convert.ToInt32(integerValue);
                            }
                        }
                        else if (scheduleFilter.IsStringValue)
                        {
                            attributeFilter.CheckValue = System.Convert.ToString(scheduleFilter.GetStringValue());
                        }
                        else if (scheduleFilter.IsElementIdValue)
                        {
                            // Element id values are compared by the element's full name; an id
                            // with no element in the document gives a null check value.
                            Element element = vs.Document.GetElement(scheduleFilter.GetElementIdValue());
                            if (element == null)
                            {
                                attributeFilter.CheckValue = null;
                            }
                            else
                            {
                                attributeFilter.CheckValue = element.GetFullName();
                            }
                            // NotEqual passes this check because it was mapped to Equal with
                            // Inverted set; every other operator is reported and the filter is not
                            // added.
                            if (attributeFilter.FilterType != AttributeFilterType.Equal)
                            {
                                //The filtertype is wrong. Only "equal" is allowed for element ids.
                                message.AppendLine(string.Format("The filter \"{0}\" with operator \"{1}\" couldn't be imported", schedulefiled.GetName(), attributeFilter.FilterType));
                                continue;
                            }
                        }
                        // Only filters that got through the operator switch and the element id
                        // check get here.
                        filters.Add((SmartObjectFilter)attributeFilter);
                    }
                }
            }
            finally
            {
                if (enumerator != null)
                {
                    enumerator.Dispose();
                }
            }
            // All converted filters are combined with a logical AND; with none, ds.Filter is left
            // as it was.
            if (filters.Count > 0)
            {
                ds.Filter = (SmartObjectFilter)new LogicalAndFilter((IEnumerable<SmartObjectFilter>)filters);
            }
            //Create sort/group fields (and set the sort order and footer enabled properties).
            var sortGroupEnumerator = vs.Definition.GetSortGroupFields().GetEnumerator();
            // As with the filters, the enumerator is disposed in the finally block.
            try
            {
                while (sortGroupEnumerator.MoveNext())
                {
                    ScheduleSortGroupField scheduleSortGroupField = sortGroupEnumerator.Current;
                    SortGroupColumn sortGroupColumn = new SortGroupColumn();
                    // Sort/group fields whose field produced no column are skipped without a
                    // message.
                    var tableColumn2 = FindColumnFromFieldID(table, scheduleSortGroupField.FieldId);
                    if (tableColumn2 != null)
                    {
                        // ColumnID uses the same integer field id that GetColumnFromField stored
                        // as the column ID, which ties the sort/group entry to its column.
                        sortGroupColumn.ColumnID = scheduleSortGroupField.FieldId.IntegerValue;
                        // Any order other than Ascending becomes Descending.
                        if (scheduleSortGroupField.SortOrder == ScheduleSortOrder.Ascending)
                        {
                            sortGroupColumn.SortOrder = SortingOrder.Ascending;
                        }
                        else
                        {
                            sortGroupColumn.SortOrder = SortingOrder.Descending;
                        }
                        // The header, footer, count, title and blank-line flags are copied one by
                        // one from the schedule's sort/group field.
                        sortGroupColumn.ShowFooter = scheduleSortGroupField.ShowFooter;
                        sortGroupColumn.ShowHeader = scheduleSortGroupField.ShowHeader;
                        sortGroupColumn.ShowFooterCount = scheduleSortGroupField.ShowFooterCount;
                        sortGroupColumn.ShowFooterTitle = scheduleSortGroupField.ShowFooterTitle;
                        sortGroupColumn.ShowBlankLine = scheduleSortGroupField.ShowBlankLine;
                        table.SortGroupColumns.Add(sortGroupColumn);
                    }
                }
            }
            finally
            {
                if (sortGroupEnumerator != null)
                {
                    sortGroupEnumerator.Dispose();
                }
            }
            //Copy other properties
            table.ShowGrandTotal = vs.Definition.ShowGrandTotal;
            table.ShowGrandTotalCount = vs.Definition.ShowGrandTotalCount;
            table.ShowGrandTotalTitle = vs.Definition.ShowGrandTotalTitle;
            table.IsItemized = vs.Definition.IsItemized;

            //Return the table.
            messages = message.ToString();
            return table;
        }

        /// <summary>
        /// Get the matching attribute from a list of all available attributes for a given ScheduleField. If no matching attribute could be found, null/Nothing will be returned.
        /// </summary>
        /// <param name="doc">The document of the schedule.</param>
        /// <param name="allAttributes">List of all available attributes.</param>
        /// <param name="field">The schedule field.</param>
        public static ObjectAttribute GetAttributeFromField(
            Autodesk.Revit.DB.Document doc, 
            List<ObjectAttribute> allAttributes, 
            ScheduleField field)
        {
            // Passes the field's spec type id, which the core overload only uses when it has to
            // create a built-in parameter because the attribute list is null.
            return GetAttributeFromField(doc, allAttributes, field.FieldType, field.ParameterId, field.GetSpecTypeId());
        }

        /// <summary>
        /// Get the matching attribute for a given SchedulableField. If no matching attribute could be found, null/Nothing will be returned.
        /// </summary>
        /// <param name="doc">The document of the schedule.</param>
        /// <param name="field">The schedulable field.</param>
        public static ObjectAttribute GetAttributeFromField(
            Autodesk.Revit.DB.Document doc,
            SchedulableField field)
        {
            // With a null attribute list and a null spec type, built-in parameters are always
            // created as Text parameters, and database parameters are always created from their
            // definitions.
            return GetAttributeFromField(
                doc, 
                null,
                field.FieldType, 
                field.ParameterId, 
                null);
        }

        /// <summary>
        /// Resolves an attribute in stages: the field type picks an AttributeSource, Count fields
        /// get a special parameter, negative ids are treated as built-in parameters, and other ids
        /// are looked up as ParameterElements. Any ElementParameter result is then cloned before it
        /// is returned. Candidates are taken from allAttributes when it is given, and built new
        /// when it is not.
        /// </summary>
        private static ObjectAttribute GetAttributeFromField(
            Autodesk.Revit.DB.Document doc,
            List<ObjectAttribute> allAttributes,
            ScheduleFieldType fieldtype, ElementId paramid,
            ForgeTypeId unitType)
        {
            AttributeSource attsource;
            // Instance, Count and formula fields all map to the Instance source; any field type
            // not listed returns null, so its field is not imported.
            switch (fieldtype)
            {
                case ScheduleFieldType.Instance:
                case ScheduleFieldType.Count:
                case FormulaFieldType:
                    {
                        attsource = AttributeSource.Instance;
                        break;
                    }
                case ScheduleFieldType.ElementType:
                    {
                        attsource = AttributeSource.Type;
                        break;
                    }
                case FromRoomFieldType:
                    {
                        attsource = AttributeSource.FromRoom;
                        break;
                    }
                case ToRoomFieldType:
                    {
                        attsource = AttributeSource.ToRoom;
                        break;
                    }
                case ProjectInfoFieldType:
                    {
                        attsource = AttributeSource.ProjectInfo;
                        break;
                    }
                case MaterialFieldType:
                    {
                        attsource = AttributeSource.Material;
                        break;
                    }
                case MaterialQuantityFieldType:
                case LinkInstanceFieldType:
                    {
                        attsource = AttributeSource.Quantity;
                        break;
                    }
                case AnalyticalFieldType:
                    {
                        attsource = AttributeSource.Analytical;
                        break;
                    }
                case CategoryFieldType:
                    {
                        attsource = AttributeSource.Category;
                        break;
                    }
                default:
                    // Returning here skips the FilterTag assignment at the end, because nothing
                    // was created.
                    return null;
            }
            ObjectAttribute newAttribute = null;
            // Count fields ignore paramid entirely.
            if (fieldtype == ScheduleFieldType.Count)
            {
                //If the field type is ScheduleFieldType.Count, we must use a special parameter for the Count.
                newAttribute = SpecialParameter.Create(SpecialParameterType.Count, attsource);
            }
            else if (paramid.GetValue() < 0)
            {
                // Negative parameter ids are cast straight to BuiltInParameter.
                BuiltInParameter builtInParam = (BuiltInParameter)paramid.GetValue();
                
                // Values not listed here keep their id and no attribute yet, so they go on to the
                // lookup below.
                switch (builtInParam)
                {
                    case MaterialParameterAlias:
                        {
                            builtInParam = MaterialParameter;
                            break;
                        }
                    case MaterialVolumeParameter:
                        {
                            newAttribute = SpecialParameter.Create(SpecialParameterType.Material_Volume, attsource);
                            break;
                        }
                    case MaterialAreaParameter:
                        {
                            newAttribute = SpecialParameter.Create(SpecialParameterType.Material_Area, attsource);
                            break;
                        }
                }
                // Still null here unless the switch chose the volume or area special parameter.
                if (newAttribute == null)
                {
                    if (allAttributes != null)
                    {
                        //Try to see if we can find an exising internal parameter.
                        if (attsource == AttributeSource.Instance | attsource == AttributeSource.Type)
                        {
                            //For instance and type parameters, first try to find a matching instance attribute.
                            newAttribute = allAttributes.FirstOrDefault(it => it.Source == AttributeSource.Instance && it is InternParameter && ((InternParameter)it).BuiltinParameter == builtInParam);
                            // CheckJoinable receives the full attribute list, so the match can be
                            // checked against the other available attributes.
                            if (newAttribute != null)
                            {
                                ((ElementParameter)newAttribute).CheckJoinable(allAttributes);
                            }
                            else
                            {
                                //If that fails, try to find a matching type attribute. A user can define if the attribute should be used as an instance or type attribute anyway.
                                newAttribute = allAttributes.FirstOrDefault(it => it.Source == AttributeSource.Type && it is InternParameter && ((InternParameter)it).BuiltinParameter == builtInParam);
                            }
                        }
                        else
                        {
                            //For any other parameter we can simply check if one exists that matches the source.
                            newAttribute = allAttributes.FirstOrDefault(it => it.Source == attsource && it is InternParameter && ((InternParameter)it).BuiltinParameter == builtInParam);
                        }
                    }
                    else
                    {
                        //Without a list of available attributes, create one.
                        newAttribute = InternParameter.Create(builtInParam, (unitType != null) ? MParameterType.Measurement : MParameterType.Text, attsource, false);
                    }
                }
            }
            else
            {
                // A non-negative id is resolved in the schedule's document; if it isn't a
                // ParameterElement, newAttribute stays null and the field is rejected.
                Element element = doc.GetElement(paramid);
                if (element != null && element is ParameterElement)
                {
                    ParameterElement parameterElement = (ParameterElement)element;
                    //The parameter is a real database parameter.
                    if (newAttribute == null)
                    {
                        // The list starts empty, so with no available attributes the lookups below
                        // find nothing and a new parameter is created further down.
                        List<ObjectAttribute> list = new List<ObjectAttribute>();
                        if (allAttributes != null)
                        {
                            //Restrict the set of available attributes so only attributes of the same parameter group can be used.
                            if (element is SharedParameterElement)
                            {
                                // Shared parameters are matched by GUID, so a shared parameter
                                // matches even when its name differs.
                                list = allAttributes.Where(it => it is SharedParameter && ((SharedParameter)it).Guid == ((SharedParameterElement)element).GuidValue).ToList();
                            }
                            else
                            {
                                // Project parameters are matched by exact, case-sensitive name,
                                // because TextCompare is false.
                                list = allAttributes.Where(it => it is ProjectParameter && Operators.CompareString(((ProjectParameter)it).Name, element.Name, TextCompare: false) == 0).ToList();
                            }
                        }
                        // Instance and Type fields use the same fallback as built-in parameters:
                        // an Instance match first, then a Type match.
                        if (attsource == AttributeSource.Instance | attsource == AttributeSource.Type)
                        {
                            //For instance and type parameters, we can check if one matches the source, or try to find one with a succeeding source.
                            newAttribute = list.FirstOrDefault(it => it.Source == AttributeSource.Instance);
                            if (newAttribute != null)
                            {
                                ((ElementParameter)newAttribute).CheckJoinable(allAttributes);
                            }
                            else
                            {
                                newAttribute = list.FirstOrDefault(it => it.Source == AttributeSource.Type);
                            }
                        }
                        else
                        {
                            //Any other parameter: Check for a matching source.
                            newAttribute = list.FirstOrDefault(it => it.Source == attsource);
                        }
                    }
                    // Creation from the parameter's definition happens only when no candidate
                    // matched the source, so even an unknown parameter yields a column.
                    if (newAttribute == null)
                    {
                        //If no attribute could be found within the set of available attributes, create a new one.
                        if (element is SharedParameterElement)
                        {
                            // The new shared parameter keeps the element's GUID, so later matches
                            // against it by GUID still work.
                            newAttribute = SharedParameter.Create(((SharedParameterElement)element).GuidValue, parameterElement.GetDefinition(), attsource);
                        }
                        else
                        {
                            newAttribute = ProjectParameter.Create(parameterElement.GetDefinition(), attsource);
                        }
                    }
                }
            }
            // Clones only ElementParameter results; special parameters are returned as created.
            if (newAttribute != null && newAttribute is ElementParameter)
            {
                //Whenever we use an element parameter, make a clone of it so it can be modified without affecting other tables.
                newAttribute = (ObjectAttribute)newAttribute.Clone();
                //Since we are dealing with a clone by now, we can change the JoinesWithTypeParameter flag.
                ElementParameter elementParameter = (ElementParameter)newAttribute;
                // Joinable is nullable, and only a true value sets JoinedWithTypeParameter; null
                // counts as false.
                if (elementParameter.Joinable.GetValueOrDefault())
                {
                    elementParameter.JoinedWithTypeParameter = true;
                }
            }
            if (newAttribute != null)
            {
                // Every attribute returned from here is tagged as coming from a schedule field.
                newAttribute.FilterTag = AttributeFilterTag.ScheduleField;
            }
            return newAttribute;
        }
        /// <summary>
        /// Finds the first column that is bound to the given field id.
        /// </summary>
        /// <param name="table">The table to search.</param>
        /// <param name="fieldid">The schedule field id.</param>
        private static TableColumn FindColumnFromFieldID(Wellalor.Tables.Data.Table table, Autodesk.Revit.DB.ScheduleFieldId fieldid)
        {
            // Returns the first column whose ID equals the field's integer value, or null when no
            // field produced that column.
            return table.Columns.FirstOrDefault(it => it.ID == fieldid.IntegerValue);
        }

        /// <summary>
        /// Scans the parameter set and returns true at the first parameter whose definition is an
        /// InternalDefinition with the given built-in parameter; other definitions are skipped, and
        /// an empty set returns false.
        /// </summary>
        private static bool ContainBuiltInParameter(ParameterSet paramlist, BuiltInParameter builtinParam)
        {
            foreach (Autodesk.Revit.DB.Parameter item in paramlist)
            {
                if (!(item.Definition is Autodesk.Revit.DB.InternalDefinition it)) continue;

                if (it.BuiltInParameter == builtinParam)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Create a new table column from a ViewSchedule field.
        /// </summary>
        /// <param name="doc">The document of the schedule.</param>
        /// <param name="allAttributes">List of all available attributes that could match fields in the ViewSchedule.</param>
        /// <param name="field">The schedule field.</param>
        private static TableColumn GetColumnFromField(
            Autodesk.Revit.DB.Document doc,
            List<ObjectAttribute> allAttributes, 
            ScheduleField field)
        {
            // A null attribute makes this method return null, and Create then lists the field as
            // unimported.
            ObjectAttribute attributeFromField = ViewScheduleUtils.GetAttributeFromField(doc,
                allAttributes, field);
            if (attributeFromField != null)
            {
                // The column ID is the schedule field id, the link that filter and sort/group
                // conversion in Create depend on.
                TableColumn tableColumn = new TableColumn(attributeFromField, false)
                {
                    HeaderText = field.ColumnHeading,
                    ID = field.FieldId.IntegerValue
                };
                // Display types not handled here fall back to CalculationType.None, the same as
                // Standard.
                switch (field.DisplayType)
                {
                    case ScheduleFieldDisplayType.Standard:
                        {
                            tableColumn.CalculationType = CalculationType.None;
                            break;
                        }
                    case ScheduleFieldDisplayType.Totals:
                        {
                            tableColumn.CalculationType = CalculationType.Total;
                            break;
                        }
                    case SummaryDisplayType:
                        {
                            tableColumn.CalculationType = CalculationType.Summary;
                            break;
                        }
                    case MinDisplayType:
                        {
                            tableColumn.CalculationType = CalculationType.Min;
                            break;
                        }
                    case MaxDisplayType:
                        {
                            tableColumn.CalculationType = CalculationType.Max;
                            break;
                        }
                    default:
                        {
                            tableColumn.CalculationType = CalculationType.None;
                            break;
                        }
                }
                // Hidden fields still become columns, just invisible ones, so filters and
                // sort/group settings on them still find their column.
                tableColumn.Visible = !field.IsHidden;

                return tableColumn;
            }

            return null;
        }
    }
}
