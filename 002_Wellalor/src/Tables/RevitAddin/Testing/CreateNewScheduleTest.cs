/*
 * Test job that, inside a Revit transaction, adds a worksheet named after the job. If the active
 * worksheet can take a table, it builds one over wall elements with family-and-type, volume and
 * surface-area columns. It then inserts that table into the active worksheet.
 */
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using Wellalor.Tables.Extensions;
using Wellalor.Tables.RevitAddin.Data;
using Wellalor.Tables.RevitAddin.Utils;
using Wellalor.Tables.Utils;
using System;

namespace Wellalor.Tables.RevitAddin.Testing
{
    public class CreateNewScheduleTest : JobUnit
    {
        private Document _revitdoc;
        private MySpreadsheetControl _spreadsheet;

        public CreateNewScheduleTest(Document doc, MySpreadsheetControl spreadsheet)
        {
            // String.Format with no arguments returns the text unchanged; name and description are
            // the same string.
            _description = String.Format("Create new wall schedule");
            _name = _description;
            _spreadsheet = spreadsheet;
            _revitdoc = doc;
        }

        protected override void DoInternWork()
        {
            // Worksheet and table are created inside the transaction, so an exception from any
            // step ends up in DoWork's message buffers.
            RevitHelper.RunActionWithTransaction(() => {

                _spreadsheet.Document.Worksheets.Add(_name);

                // The check and the insertion both use ActiveWorksheet, not the sheet object
                // returned by Add.
                if (_spreadsheet.ActiveWorksheet.CanAddTable())
                {

                    var b = new System.Collections.Generic.List<BuiltInCategory>();
                    b.Add(BuiltInCategory.OST_Walls);
                    ElementCollection ds = ElementCollection.Create(b, false);

                    // Column order follows the list order: family and type first, then volume,
                    // then surface area.
                    var attrs = new System.Collections.Generic.List<ObjectAttribute>();
                    attrs.Add(InternParameter.Create(BuiltInParameter.ELEM_FAMILY_AND_TYPE_PARAM));
                    attrs.Add(SpecialParameter.Create(SpecialParameterType.Geometry_Volumne));
                    attrs.Add(SpecialParameter.Create(SpecialParameterType.Geometry_SurfaceArea));

                    Table table = new Table(attrs, ds);
                    _spreadsheet.ActiveWorksheet.AddTable(table);
                }
            }, null, false);
        }
    }
}
