/*
 * Test job that copies an existing Revit schedule into a new worksheet. Inside a transaction it
 * adds a sheet named after the job and looks up the ViewSchedule by view name. It converts that
 * view into a table with ViewScheduleUtils.Create and adds the result to the active worksheet.
 * Conversion errors go into the job's messages, so DoWork can return true while Messages is
 * non-empty.
 */
using Autodesk.Revit.DB;
using DevExpress.Spreadsheet;
using Wellalor.Tables.Data;
using Wellalor.Tables.Extensions;
using Wellalor.Tables.RevitAddin.Data;
using Wellalor.Tables.RevitAddin.Extensions;
using Wellalor.Tables.RevitAddin.Utils;
using Wellalor.Tables.Utils;
using DX = DevExpress.Spreadsheet;
using System.Windows.Forms;

namespace Wellalor.Tables.RevitAddin.Testing
{
    public class ImportScheduleTest : JobUnit
    {
        private Document _revitdoc;
        private MySpreadsheetControl _spreadsheet;

        private string _viewname;

        public ImportScheduleTest(Document doc, MySpreadsheetControl spreadsheet, string name, string viewname)
        {
            _description = name;
            _name = name;
            _viewname = viewname;
            _spreadsheet = spreadsheet;
            _revitdoc = doc;
        }

        protected override void DoInternWork()
        {
            RevitHelper.RunActionWithTransaction(() => {

                _spreadsheet.Document.Worksheets.Add(_name);

                if (_spreadsheet.ActiveWorksheet.CanAddTable())
                {

                    // The schedule is looked up by its view name, not by id.
                    ViewSchedule schedule = _revitdoc.GetElementFromName<ViewSchedule>(_viewname);

                    string errors = null;

                    // errors starts null and is filled by reference; the call may also return
                    // null, and both cases are checked separately below.
                    Wellalor.Tables.Data.Table table = ViewScheduleUtils.Create(schedule, ref errors);

                    if (!string.IsNullOrEmpty(errors))
                    {
                        // Append adds no line break, so the error text is taken exactly as
                        // returned.
                        _messages.Append(errors);
                    }

                    if (table != null)
                    {
                        _spreadsheet.ActiveWorksheet.AddTable(table);
                    }
                }
            }, null, false);
        }
    }
}
