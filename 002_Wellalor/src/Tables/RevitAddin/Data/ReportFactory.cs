/*
 * Builds report tables and bar charts on a DevExpress worksheet from a Revit model. Most methods
 * follow one pattern: pick the source rows (an ElementCollection of Revit elements, or a
 * WorksetCollection), define two attributes where the first labels the bars and the second
 * supplies their values, wrap them in a Tables.Data.Table, set sorting, totals, styles and chart
 * options, and then call Worksheet.AddTable, which writes everything at once. The family report
 * lets AddTable place the table and then edits those cells and adds its own chart using the row
 * indices the table reports. The shared-parameter matrix writes cells directly, anchored at the
 * selected cell, between Workbook.BeginUpdate and EndUpdate.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using DevExpress.Spreadsheet;
using DevExpress.Spreadsheet.Charts;
using Wellalor.Tables.Data;
using Wellalor.Tables.Extensions;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.My.Resources;
using Wellalor.Tables.RevitAddin.Utils;
using Wellalor.Tables.Utils;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;

namespace Wellalor.Tables.RevitAddin.Data
{
    /// <summary>
    /// Holds only static methods, and each one builds a complete report by itself. No state is
    /// shared between calls, so callers can invoke them in any order on any worksheet.
    /// </summary>
    public class ReportFactory
    {
        #region RevitModelReporting

        /// <summary>
        /// Creates a table with entity names and instance counts
        /// </summary>
        /// <param name="Worksheet"></param>
        /// <param name="RevitDBDocument"></param>
        public static void CreateModelBasedElementsReport(Worksheet Worksheet, Document RevitDBDocument)
        {
            // When the worksheet cannot take a table, the method returns without writing anything
            // and without telling the user.
            if (Worksheet.CanAddTable())
            {
                // Restricts the collection to element instances; the second argument is passed
                // through as it stands.
                ElementCollection Elements = ElementCollection.Create(OnlyInstances: true, false);
                // The order of this list fixes the column order: the code below treats Columns[0]
                // as the type-name label and Columns[1] as the count, and the chart is wired to
                // those two indices.
                List<ObjectAttribute> Attributes = new List<ObjectAttribute>
                {
                    InternParameter.Create(BuiltInParameter.ALL_MODEL_TYPE_NAME, MParameterType.Text, AttributeSource.TypeDependent), // 1.st column (Label of bars)
                    SpecialParameter.Create(SpecialParameterType.Count, AttributeSource.TypeDependent) // 2.nd column (Value of bars)
                };
                // With IsItemized false, rows are collapsed by the sort-group columns rather than
                // listed one element at a time; the workset report sets it true instead.
                Tables.Data.Table Table = new Tables.Data.Table(Attributes, Elements)
                {
                    Caption = Resources.ReportFactory_R037,
                    IsItemized = false
                };

                // The first sort key is the count, descending, and the name is added afterwards as
                // a tie-breaker. For example, Floors 30, Doors 12 and Walls 12 list Floors first,
                // then Doors and Walls in the name column's default order.
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[1]));
                Table.SortGroupColumns[0].SortOrder = SortingOrder.Descending;
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[0]));

                // Summing the count column makes the grand total the number of all instances
                // covered by the table.
                Table.Columns[1].CalculationType = CalculationType.Sum;
                Table.Columns[0].HeaderText = Resources.ReportFactory_R001;
                Table.Columns[1].HeaderText = Resources.ReportFactory_R002;
                Table.FormatOptions.HeaderStyle.StyleName = "Normal_Bold_Italic";
                Table.FormatOptions.FooterStyle.StyleName = "Normal_Italic";
                // Shows a labelled grand-total row but no row count, because the summed value
                // already is the total count.
                Table.ShowGrandTotal = true;
                Table.ShowGrandTotalCount = false;
                Table.GrandTotalTitle = Resources.ReportFactory_R005;
                Table.ChartOptions.Enabled = true;
                Table.ChartOptions.ChartType = ChartType.BarClustered;
                // The chart finds its label and value series through the column IDs, so these must
                // be read from the columns the constructor built from the attribute list.
                Table.ChartOptions.DescriptionColumnID = Table.Columns[0].ID;
                Table.ChartOptions.ValueColumnID = Table.Columns[1].ID;
                Table.FormatOptions.ShowGridLines = false;
                Table.FormatOptions.ShowSheetHeadings = true;

                // Every option above must be set before this call, because AddTable writes the
                // table and chart using the settings as they stand at that moment.
                Worksheet.AddTable(Table);
            }
        }
        /// <summary>
        /// Creates a table with element type names and instance counts
        /// </summary>
        /// <param name="Worksheet"></param>
        /// <param name="RevitDBDocument"></param>
        public static void CreateTypeReportByNumber(Worksheet Worksheet, Document RevitDBDocument)
        {
            // The user picks the categories here, and an empty result cancels the report. Only the
            // first selected category is used below, so any further choices are ignored.
            List<BuiltInCategory> categories = RevitHelper.SelectCategories();

            if (categories.Count == 0)
            {
                return;
            }


            // Builds the collection from the first chosen category only.
            ElementCollection Elements = ElementCollection.Create(new BuiltInCategory?(categories[0]), true);
            List<ObjectAttribute> Attributes = new List<ObjectAttribute>
                {
                    RevitHelper.CreateElementNameAttribute(), // 1.st column (Label of bars)
                    SpecialParameter.Create(SpecialParameterType.CountOfInstance, AttributeSource.TypeDependent) // 2.nd column (Value of bars)
                };
            Tables.Data.Table Table = new Tables.Data.Table(Attributes, Elements);
            // Filters on the instance-count attribute so that types with zero placed instances get
            // no row and no bar.
            Table.Datasource.Filter = AttributeFilter.Create(Attributes[1], AttributeFilterType.GreaterThan, 0);

            // Uses a single sort key, count descending. Rows with equal counts are not ordered by
            // name, unlike the model and view-family reports.
            Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[1]));
            Table.SortGroupColumns[0].SortOrder = SortingOrder.Descending;

            Table.Columns[1].CalculationType = CalculationType.Sum;
            Table.Columns[0].HeaderText = Resources.ReportFactory_R008;
            Table.Columns[1].HeaderText = Resources.ReportFactory_R009;
            Table.FormatOptions.HeaderStyle.StyleName = "Normal_Bold_Italic";
            Table.FormatOptions.FooterStyle.StyleName = "Normal_Italic";
            Table.ShowGrandTotal = true;
            // Unlike the other count reports, this one also shows the grand-total row count and
            // sets no GrandTotalTitle.
            Table.ShowGrandTotalCount = true;
            Table.ChartOptions.Enabled = true;
            Table.ChartOptions.ChartType = ChartType.BarClustered;
            Table.ChartOptions.DescriptionColumnID = Table.Columns[0].ID;
            Table.ChartOptions.ValueColumnID = Table.Columns[1].ID;
            Table.FormatOptions.ShowGridLines = false;
            Table.FormatOptions.ShowSheetHeadings = true;


            Worksheet.AddTable(Table);
        }
        /// <summary>
        /// Creates a table with room names and instance counts (filters all placed rooms only).
        /// </summary>
        /// <param name="Worksheet"></param>
        /// <param name="RevitDBDocument"></param>
        public static void CreatePlacedRoomsReport(Worksheet Worksheet, Document RevitDBDocument)
        {
            if (Worksheet.CanAddTable())
            {
                // Collects every element of the Rooms category, whether or not it is placed. The
                // placed state is then used as the grouping column, so placed and unplaced rooms
                // get separate rows.
                ElementCollection Elements = ElementCollection.Create(new BuiltInCategory?(BuiltInCategory.OST_Rooms), false);
                List<ObjectAttribute> Attributes = new List<ObjectAttribute>
                {
                    SpecialParameter.Create(SpecialParameterType.Room_IsPlaced, AttributeSource.TypeDependent), // 1.st column (Label of bars)
                    SpecialParameter.Create(SpecialParameterType.Count, AttributeSource.TypeDependent) // 2.nd column (Value of bars)
                };
                Tables.Data.Table Table = new Tables.Data.Table(Attributes, Elements)
                {
                    IsItemized = false
                };

                // Grouping and sorting use the placed flag itself, in descending order, and the
                // summed count gives the number of rooms in each group.
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[0]));
                Table.SortGroupColumns[0].SortOrder = SortingOrder.Descending;
                Table.Columns[1].CalculationType = CalculationType.Sum;
                Table.Columns[0].HeaderText = Resources.ReportFactory_R012;
                Table.Columns[1].HeaderText = Resources.ReportFactory_R013;
                Table.FormatOptions.HeaderStyle.StyleName = "Normal_Bold_Italic";
                Table.FormatOptions.FooterStyle.StyleName = "Normal_Italic";
                Table.ShowGrandTotal = true;
                Table.ShowGrandTotalCount = false;
                Table.GrandTotalTitle = Resources.ReportFactory_R016;
                Table.ChartOptions.Enabled = true;
                Table.ChartOptions.ChartType = ChartType.BarClustered;
                Table.ChartOptions.DescriptionColumnID = Table.Columns[0].ID;
                Table.ChartOptions.ValueColumnID = Table.Columns[1].ID;
                Table.FormatOptions.ShowGridLines = false;
                Table.FormatOptions.ShowSheetHeadings = true;

                Worksheet.AddTable(Table);
            }

        }

        /// <summary>
        /// Builds a table of families in one user-chosen category, grouped by family with a name
        /// count. After AddTable, it rewrites the two header cells, adds its own bar chart over the
        /// data cells, and sorts those cells by count. This table has no ChartOptions, so the chart
        /// and sheet view are set up by hand.
        /// </summary>
        public static void CreateFamilyReportByNumber(Worksheet Worksheet, Document RevitDBDocument)
        {
            if (!Worksheet.CanAddTable())
            {
                return;
            }

            List<BuiltInCategory> categories = RevitHelper.SelectCategories();

            if (categories.Count == 0)
            {
                return;
            }

            BuiltInCategory selectedCategory = categories[0];

            // Collects Family elements and then narrows them to the selected category through
            // FilterData.
            ElementCollection Elements = ElementCollection.Create(typeof(Family));
            Elements.FilterData.Categories.Add(selectedCategory);


            // The first attribute groups the rows and the second is counted, so each group shows
            // how many names it contains.
            List<ObjectAttribute> Attributes = new List<ObjectAttribute>
            {
                InternParameter.Create(BuiltInParameter.ELEM_FAMILY_PARAM, MParameterType.FamilyType, AttributeSource.TypeDependent), // 1.st column (Label of bars)
                RevitHelper.CreateElementNameAttribute() // 2.nd column (Value of bars)              
            };
            Tables.Data.Table Table = new Tables.Data.Table(Attributes, Elements)
            {
                IsItemized = false
            };

            Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[0]));        
            // Count, not Sum, because the second column holds names and not numbers.
            Table.Columns[1].CalculationType = CalculationType.Count;

            Table.ShowGrandTotal = true;
            Table.ShowGrandTotalCount = true;

            // The row and column indices read below describe where the table landed, so they are
            // only read after AddTable has placed it.
            Worksheet.AddTable(Table);

            #region PostCreateTable

            // A is the sheet column of the first table column, and the second table column is
            // taken to be at A + 1 in every cell address below.
            int A = Table.Columns[0].GetColumnIndex(true);

            int INT_DataFirstRowIndex = Table.DataFirstRowIndex;
            int INT_DataLastRowIndex = Table.DataLastRowIndex;
            int INT_HeaderRowIndex = Table.HeaderRowIndex;
            int INT_FooterRowIndex = Table.FooterRowIndex;

            // The header label is formatted with the enum name of the category (for example
            // OST_Doors), not a display name.
            string ItemLabel = string.Format(Resources.ReportFactory_R017, selectedCategory.ToString());
            // The value header is the second attribute's name.
            string Valuelabel = string.Format("{0}", Attributes[1].Name);

            Worksheet[INT_HeaderRowIndex, A].SetValue(ItemLabel);
            Worksheet[INT_HeaderRowIndex, A + 1].SetValue(Valuelabel);
            Worksheet[INT_HeaderRowIndex, A].Font.Bold = true;
            Worksheet[INT_HeaderRowIndex, A].Font.Italic = true;
            Worksheet[INT_HeaderRowIndex, A + 1].Font.Bold = true;
            Worksheet[INT_HeaderRowIndex, A + 1].Font.Italic = true;

            CellRange Range;
            // FromLTRB takes left column, top row, right column, bottom row, so the range is the
            // two data columns over the data rows only, with header and footer left out.
            Range = Worksheet.Range.FromLTRB(A, INT_DataFirstRowIndex, A + 1, INT_DataLastRowIndex);

            // The chart is bound to the cell range, so the sort applied to that range later
            // changes what the bars show.
            Chart chart = Worksheet.Charts.Add(ChartType.BarClustered, Range);
            // Anchors the chart on the header row, five columns right of the table, which leaves a
            // gap after the two table columns.
            chart.TopLeftCell = Worksheet[INT_HeaderRowIndex, A + 5];

            int cellRangeDifference = 0;
            // This is the distance from the header row to the footer row, so it is one more than
            // the number of data rows when the footer directly follows the data.
            int NumberOfDataRows = INT_FooterRowIndex - INT_HeaderRowIndex;

            // The chart grows wider with the row span: up to 20 gives 10 columns, 21 to 50 gives
            // 15, and anything larger gives 20. For example, a header at row 3 and a footer at row
            // 40 give a span of 37, so the chart ends at column A + 15.
            if (NumberOfDataRows <= 20)
            {
                cellRangeDifference = 10;
            }
            else if (NumberOfDataRows >= 21 && NumberOfDataRows <= 50)
            {
                cellRangeDifference = 15;
            }
            else
            {
                cellRangeDifference = 20;
            }

            // Ends the chart on the footer row, so its height matches the table's height.
            chart.BottomRightCell = Worksheet[INT_FooterRowIndex, A + cellRangeDifference];

            chart.Style = ChartStyle.Style2;

            // Removes the chart's fill and outline so that it sits directly on the sheet.
            chart.Fill.SetNoFill();
            chart.Outline.SetNoFill();
            // Sorts the data range by its second column (offset 1) in descending order, putting
            // the largest counts first in both the cells and the chart.
            Worksheet.Sort(Range, 1, false);

            // Set directly on the active view because this table was built without the
            // FormatOptions used by the other reports.
            Worksheet.ActiveView.ShowGridlines = false;
            Worksheet.ActiveView.ShowHeadings = true;

            #endregion


        }
        /// <summary>
        /// Creates a table counting views by whether they are placed on sheets
        /// </summary>
        /// <param name="Worksheet"></param>
        /// <param name="RevitDBDocument"></param>
        public static void CreateReportViewsOnSheets(Worksheet Worksheet, Document RevitDBDocument)
        {
            if (Worksheet.CanAddTable())
            {
                // Template views are excluded by comparing the View.IsTemplate property with
                // false, so only real views are counted.
                ElementCollection Elements = ElementCollection.Create(new BuiltInCategory?(BuiltInCategory.OST_Views), false);
                Elements.Filter = AttributeFilter.Create(new RevitClassProperty(typeof(Autodesk.Revit.DB.View), "IsTemplate", null, false),
                 AttributeFilterType.Equal,
                 false);

                List<ObjectAttribute> Attributes = new List<ObjectAttribute>
                {
                    SpecialParameter.Create(SpecialParameterType.View_PlacedOnSheet, AttributeSource.TypeDependent), // 1.st column (Label of bars)
                    SpecialParameter.Create(SpecialParameterType.Count, AttributeSource.TypeDependent) // 2.nd column (Value of bars)
                };
                Tables.Data.Table Table = new Tables.Data.Table(Attributes, Elements)
                {
                    IsItemized = false
                };
                // Groups by the placed-on-sheet value in descending order, and the summed count
                // gives the number of views in each group.
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[0]));
                Table.SortGroupColumns[0].SortOrder = SortingOrder.Descending;
                Table.Columns[1].CalculationType = CalculationType.Sum;
                Table.Columns[0].HeaderText = Resources.ReportFactory_R020;
                Table.Columns[1].HeaderText = Resources.ReportFactory_R021;
                Table.FormatOptions.HeaderStyle.StyleName = "Normal_Bold_Italic";
                Table.FormatOptions.FooterStyle.StyleName = "Normal_Italic";
                Table.ShowGrandTotal = true;
                Table.ShowGrandTotalCount = false;
                Table.GrandTotalTitle = Resources.ReportFactory_R024;
                Table.ChartOptions.Enabled = true;
                Table.ChartOptions.ChartType = ChartType.BarClustered;
                Table.ChartOptions.DescriptionColumnID = Table.Columns[0].ID;
                Table.ChartOptions.ValueColumnID = Table.Columns[1].ID;
                Table.FormatOptions.ShowGridLines = false;
                Table.FormatOptions.ShowSheetHeadings = true;

                Worksheet.AddTable(Table);
            }
        }
        /// <summary>
        /// Writes a matrix with one row per shared parameter and one column per selected category,
        /// anchored at the top-left of the selected cell. Columns c to c+3 hold name, GUID, ID and
        /// UniqueId, and category columns start at c+4. A cell is marked when the parameter's
        /// binding includes that category. A final row holds COUNTA totals. FreezePanes fixes the
        /// heading row and the four info columns.
        /// </summary>
        public static void CreateSharedParameterCategoryMatrixReport(Worksheet Worksheet, Document RevitDBDocument, List<Category> Categories, bool FreezePanes = false)
        {
            if (!Worksheet.CanAddTable())
            {
                return;
            }
            // Timed so that the closing message can report how long the matrix took to build.
            Stopwatch sw = Stopwatch.StartNew();
            // More Info about Shared Parameters here: https://docs.microsoft.com/en-us/dotnet/api/autodesk.revit.db.sharedparameterelement?view=revit-2016
            // Gives a list of all categories that a sharedparamter is assigned to.


            int numberRows = 0;                     // counter for number of rows generated

            // Every position is relative to this anchor. For example, with C3 selected, headings
            // go on row 3 and parameter rows start on row 4.
            int selCellTopRow = Worksheet.SelectedCell.TopRowIndex;
            int selCellLeftColumn = Worksheet.SelectedCell.LeftColumnIndex;

            // EXTRACT
            int iTopRow = selCellTopRow;                                    // row to be used for the heading labels
            // Category columns begin after the four info columns (name, GUID, ID, UID).
            int iLeftColumn = selCellLeftColumn + 4;                        // first category column

            // Despite its name, this is a column index. It advances once for each distinct
            // category name written to the heading row.
            int cntrCellRowIndex = iLeftColumn;

            int iTopRowForHeadings = selCellTopRow + 1;
            // Both stay at -1 until the parameter loop has run and the last row is known.
            int categoriesLastRow = -1;

            int totalRowIndex = -1;

            int HeadingsRowIndex = iTopRowForHeadings;                      // row & columns to be used for the shared parameter values                        
            int HeadingsNameColIndex = selCellLeftColumn;
            int HeadingsGuidColIndex = selCellLeftColumn + 1;
            int HeadingsIDColIndex = selCellLeftColumn + 2;
            int HeadingsUIDColIndex = selCellLeftColumn + 3;


            // In Marlett the letter a is drawn as a check mark, which is how the matrix marks a
            // binding when the font is available.
            string fontNameMarlett = "Marlett";                             // the name of a Windows system font that we'll use



            // Chooses between the Marlett mark "a" and the plain fallback "X" for the whole sheet.
            bool isFontInstalled = CreationUtils.Font_Is_Installed(fontNameMarlett);            // whether or not the font is installed

            List<SharedParameterElement> sharedParms = new List<SharedParameterElement>();      

            
            // Gathers every SharedParameterElement in the document.
            sharedParms = new FilteredElementCollector(RevitDBDocument)
                 .OfClass(typeof(SharedParameterElement)).WhereElementIsNotElementType().Cast<SharedParameterElement>().ToList();       // assign all shared parameters within project, cast them as SharedParameterElement objects            


            // This exit happens before BeginUpdate, so no batch update is left open when there is
            // nothing to list.
            if (sharedParms.Count == 0)
            {
                System.Windows.Forms.MessageBox.Show("No Elements.", Wellalor.Tables.RevitAddin.My.MyProject.Application.Info.Title);
                return;
            }



            // Only the names are kept, because bindings are matched to columns by category name.
            List<string> categoryNames = Categories.Select(it => it.Name).ToList();         // category names of the selected categories

            if (categoryNames != null)
            {
                // Dictionary mapping each category name to its column index.
                // Create the column headers as well.

                Dictionary<string, int> categoryNamesColumnDictionary = new Dictionary<string, int>();

                // Must stay paired with the EndUpdate call below. Every cell write between the two
                // is batched.
                Worksheet.Workbook.BeginUpdate();       // Suppresses Recalculation after EVERY individual edit.     
                               
                Worksheet[iTopRow, HeadingsNameColIndex].SetValue("Shared Parameter Name");
                Worksheet[iTopRow, HeadingsGuidColIndex].SetValue("GUID");
                Worksheet[iTopRow, HeadingsIDColIndex].SetValue("ID");
                Worksheet[iTopRow, HeadingsUIDColIndex].SetValue("UID");



                // Duplicate names get a single column, at the position where they first appear.
                // With C3 selected and the names Walls, Doors, Walls, Walls goes to column G and
                // Doors to column H.
                foreach (string catName in categoryNames)
                {
                    // writes the category names into the heading row.
                    if (!categoryNamesColumnDictionary.ContainsKey(catName))
                    {
                        Worksheet[iTopRow, cntrCellRowIndex].SetValue(catName);                       
                        categoryNamesColumnDictionary.Add(catName, cntrCellRowIndex);
                        cntrCellRowIndex++;
                    }
                }


                

                // shared parameter element extraction containers.
                string paramName = string.Empty;
                string paramGUID = string.Empty;


                // index of the last category column.
                int numOfCategories = cntrCellRowIndex - 1;



                // Each shared parameter gets exactly one row, whether or not it is bound to any
                // selected category.
                foreach (SharedParameterElement sParam in sharedParms)      // Goes 1 by 1 through each Shared Parameter element discovered from the project at the beginning.
                {
                    #region ValueExtraction
                    paramName = string.Empty;
                    paramGUID = string.Empty;

                    paramName = sParam.Name;                                // Extract the Shared Parameter Name

                    // Puts a visible placeholder in place of an empty name, so the row still shows
                    // in the name column and is counted by COUNTA.
                    if (string.IsNullOrEmpty(paramName))                    // Stores a blank or no name shared parameter name that will be used for identification in cell.
                    {
                        paramName = "<No Shared Parameter Name available>";
                    }

                    paramGUID = sParam.GuidValue.ToString();                // Extract the GUID

                    if (string.IsNullOrEmpty(paramGUID))                    // Stores a blank or no GUID that will be used for identification in cell.
                    {
                        paramGUID = "<No GUID available>";
                    }
                    #endregion


                    Worksheet[HeadingsRowIndex, HeadingsNameColIndex].SetValue(paramName);                     // Name
                    Worksheet[HeadingsRowIndex, HeadingsGuidColIndex].SetValue(paramGUID);                     // GUID
                    // Writes the element id value next to the GUID and UniqueId.
                    Worksheet[HeadingsRowIndex, HeadingsIDColIndex].SetValue(sParam.Id.GetValue());            // ID
                    Worksheet[HeadingsRowIndex, HeadingsUIDColIndex].SetValue(sParam.UniqueId);                // UID


                    #region BookMark #1

                    // A shared parameter can be bound to multiple categories; look up its binding within the document.
                    Autodesk.Revit.DB.Binding spElementBinding = RevitDBDocument.ParameterBindings[sParam.GetDefinition()];        // created based on shared param variable.

                    // The lookup goes through the parameter's definition. A parameter with no
                    // binding in the document yields no marks, and only ElementBinding (instance
                    // or type binding) exposes a category set.
                    if (spElementBinding != null)
                    {
                        if (spElementBinding is ElementBinding)
                        {
                            foreach (Autodesk.Revit.DB.Category cat in ((ElementBinding)spElementBinding).Categories)                  // cast it back to a category, iterate through all categories in binding.
                            {
                                int colID;
                                // Categories in the binding that were not selected have no column,
                                // so they are skipped.
                                if (categoryNamesColumnDictionary.TryGetValue(cat.Name, out colID))
                                {
                                    if (isFontInstalled)
                                        Worksheet[HeadingsRowIndex, colID].SetValue("a");
                                    else
                                    {
                                        Worksheet[HeadingsRowIndex, colID].SetValue("X");
                                    }
                                }
                            }

                        }

                    }
                    #endregion

                    // Advances for every parameter, so rows line up one-to-one with the
                    // collector's order.
                    HeadingsRowIndex++;                 // increment the heading row index during the forEach. 

                    numberRows++;
                }

                
                // The total row sits directly below the last parameter row, and the data range for
                // the formulas ends one row above it.
                totalRowIndex = HeadingsRowIndex;
                categoriesLastRow = totalRowIndex - 1;

               
                // Runs from the name column across the category columns, making the headings bold
                // and fitting the column widths to their content.
                int columIndexStart = selCellLeftColumn;
                int columIndexEnd = selCellLeftColumn + 4 + categoryNames.Count;

                // This logic sets all header values to Bold.
                for (int i = columIndexStart; i <= columIndexEnd; i++)
                {
                    Worksheet[iTopRow, i].Font.Bold = true;           // the top row (Headings) are turned into Bold font.
                    Worksheet.Columns[i].AutoFit();                   // this set of columns will be autofit (columns refers to an index in the columns in the sheet.



                    // Category columns are centered and bolded as whole columns, which is why the
                    // total row's bold is cleared again further down.
                    if (i >= selCellLeftColumn + 4)
                    {
                        Worksheet.Columns[i].Alignment.Horizontal = SpreadsheetHorizontalAlignment.Center; // text is centered within the respective column
                        Worksheet.Columns[i].Font.Bold = true; // the columns (Headings) are turned into Bold font.
                    }

                }


                if (isFontInstalled)            // if the Marlett font is installed and available, sets the category range to that font.
                {
                    // The Marlett font is applied only to the mark cells, from the first to the
                    // last category column and from the first to the last parameter row, so the
                    // info columns keep their normal font.
                    Worksheet.Range.FromLTRB(iLeftColumn, iTopRowForHeadings, numOfCategories, categoriesLastRow).Font.Name = fontNameMarlett;
                }

                CellRange totalRange;
                // range of the first column, counted in the total row.
                totalRange = Worksheet.Range.FromLTRB(HeadingsNameColIndex, iTopRowForHeadings, HeadingsNameColIndex, categoriesLastRow);

                // COUNTA counts the non-empty name cells, which equals the number of parameters
                // because every row has a name or a placeholder. With A1 selected and three
                // parameters, the formula is =COUNTA(A2:A4) and gives 3.
                Worksheet[totalRowIndex, HeadingsNameColIndex].Formula = "=COUNTA(" + totalRange.GetReferenceA1() + ")";

                // The label goes in the GUID column, next to the count.
                Worksheet[totalRowIndex, HeadingsNameColIndex + 1].SetValue("(total)");       // respective cell is set with "total" title.

                // For each category column, COUNTA counts the marked cells, which gives the number
                // of listed parameters bound to that category.
                for (int col = iLeftColumn; col <= numOfCategories; col++)          // grand total at the end of each category column.
                {
                    totalRange = Worksheet.Range.FromLTRB(col, iTopRowForHeadings, col, categoriesLastRow);

                    Worksheet[totalRowIndex, col].Formula = "=COUNTA(" + totalRange.GetReferenceA1() + ")";
                }

                // The total row is italicized so it is differentiated from other cells.

                Worksheet.Rows[totalRowIndex].Font.Italic = true; 
                // Clears the bold that the whole-column formatting gave the category cells in this
                // row, so the totals read as plain italics.
                Worksheet.Rows[totalRowIndex].Font.Bold = false;


                if (FreezePanes)        // If its set to true by the UI, freeze the panes at the heading row and the shared parameter columns.
                {
                    // Freezes the panes through the heading row and through the UID column
                    // (iLeftColumn - 1), so names stay visible while scrolling across categories.
                    Worksheet.FreezePanes(iTopRow, iLeftColumn - 1);
                }
                  
                Worksheet.Workbook.EndUpdate();                                                                             // this END updateUI completes the batch edits.

                // Reports the number of parameter rows and the elapsed time after the batch update
                // has ended.
                MessageBox.Show(string.Format("Number of Rows generated: {0} - Duration in Seconds: {1}", numberRows, sw.Elapsed.TotalSeconds));
            }
        }
        #endregion

        #region Views

        /// <summary>
        /// Creates a table with view families and view counts
        /// </summary>
        /// <param name="Worksheet"></param>
        /// <param name="RevitDBDocument"></param>
        public static void CreateViewFamilyReport(Worksheet Worksheet, Document RevitDBDocument)
        {
            if (Worksheet.CanAddTable())
            {
                // Adds the view-specific extra attributes to the collection and excludes
                // templates. The filter matches the one in the views-on-sheets report.
                ElementCollection Elements = ElementCollection.Create(new BuiltInCategory?(BuiltInCategory.OST_Views), false);
                Elements.ExtraAvailableAttributes.AddRange(RevitTablesUtils.CreateExtraAttributesOfView());
                Elements.Filter = AttributeFilter.Create(new RevitClassProperty(typeof(Autodesk.Revit.DB.View), "IsTemplate", null, false),
                 AttributeFilterType.Equal,
                 false);
                List<ObjectAttribute> Attributes = new List<ObjectAttribute>
                {
                    InternParameter.Create(BuiltInParameter.VIEW_FAMILY_TYPE_NAME, MParameterType.Text, AttributeSource.TypeDependent), // 1.st column (Label of bars)
                    SpecialParameter.Create(SpecialParameterType.Count, AttributeSource.TypeDependent) // 2.nd column (Value of bars)
                };
                Tables.Data.Table Table = new Tables.Data.Table(Attributes, Elements)
                {
                    IsItemized = false
                };

                // Sorts by view count descending, and then by family name for equal counts.
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[1]));
                Table.SortGroupColumns[0].SortOrder = SortingOrder.Descending;
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[0]));

                Table.Columns[1].CalculationType = CalculationType.Sum;
                Table.Columns[0].HeaderText = "View Family";
                Table.Columns[1].HeaderText = "Views";
                Table.FormatOptions.HeaderStyle.StyleName = "Normal_Bold_Italic";
                Table.FormatOptions.FooterStyle.StyleName = "Normal_Italic";
                Table.ShowGrandTotal = true;
                Table.ShowGrandTotalCount = false;
                // Uses the same grand-total title resource as the views-on-sheets report.
                Table.GrandTotalTitle = Resources.ReportFactory_R024;
                Table.ChartOptions.Enabled = true;
                Table.ChartOptions.ChartType = ChartType.BarClustered;
                Table.ChartOptions.DescriptionColumnID = Table.Columns[0].ID;
                Table.ChartOptions.ValueColumnID = Table.Columns[1].ID;
                Table.FormatOptions.ShowGridLines = false;
                Table.FormatOptions.ShowSheetHeadings = true;

                Worksheet.AddTable(Table);
            }
        }
        #endregion

        #region Worksets
        /// <summary>
        /// Creates a table with element counts per Workset
        /// </summary>
        /// <param name="Worksheet"></param>
        /// <param name="RevitDBDocument"></param>
        public static void ElementsOfWorksetsReport(Worksheet Worksheet, Document RevitDBDocument)
        {
            if (Worksheet.CanAddTable())
            {
                // The rows come from worksets rather than elements, so the label column reads the
                // Workset.Name property directly through RevitClassProperty.
                WorksetCollection Worksets = new WorksetCollection();

                List<ObjectAttribute> Attributes = new List<ObjectAttribute>
                {
                    new RevitClassProperty(typeof(Workset), "Name", null, false), // 1.st column (Label of bars)
                    SpecialParameter.Create(SpecialParameterType.Workset_CountOfElements, AttributeSource.TypeDependent) // 2.nd column (Value of bars)
                };
                // Itemized, so each workset keeps its own row instead of being collapsed into
                // groups.
                Tables.Data.Table Table = new Tables.Data.Table(Attributes, Worksets)
                {
                    Caption = Resources.ReportFactory_R038,
                    IsItemized = true
                };


                // Lists the worksets by element count descending, with the name breaking ties. The
                // summed count column gives the total number of elements across all worksets.
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[1]));
                Table.SortGroupColumns[0].SortOrder = SortingOrder.Descending;
                Table.SortGroupColumns.Add(new SortGroupColumn(Table.Columns[0]));

                Table.Columns[1].CalculationType = CalculationType.Sum;
                Table.Columns[0].HeaderText = Resources.ReportFactory_R026;
                Table.Columns[1].HeaderText = Resources.ReportFactory_R027;
                Table.FormatOptions.HeaderStyle.StyleName = "Normal_Bold_Italic";
                Table.FormatOptions.FooterStyle.StyleName = "Normal_Italic";
                Table.ShowGrandTotal = true;
                Table.ShowGrandTotalCount = false;
                Table.GrandTotalTitle = Resources.ReportFactory_R030;
                Table.ChartOptions.Enabled = true;
                Table.ChartOptions.ChartType = ChartType.BarClustered;
                Table.ChartOptions.DescriptionColumnID = Table.Columns[0].ID;
                Table.ChartOptions.ValueColumnID = Table.Columns[1].ID;
                Table.FormatOptions.ShowGridLines = false;
                Table.FormatOptions.ShowSheetHeadings = true;

                Worksheet.AddTable(Table);

            }
        }
        #endregion
    }
}
