/*
 * Test job that adds a worksheet named after the given name inside a Revit transaction and asks
 * whether the active worksheet can take a table; it does not add a table, so any failure surfaces
 * only as an exception caught by DoWork.
 */
using DevExpress.Spreadsheet;
using Wellalor.Tables.Extensions;
using Wellalor.Tables.Utils;
using System;
using DX = DevExpress.Spreadsheet;

namespace Wellalor.Tables.RevitAddin.Testing
{
    public class CreateSpecialListTest : JobUnit
    {
        private Autodesk.Revit.DB.Document _revitdoc;
        private MySpreadsheetControl _spreadsheet;

        /// <summary>
        /// The given name is used as job name, description and worksheet name alike.
        /// </summary>
        public CreateSpecialListTest(Autodesk.Revit.DB.Document doc, MySpreadsheetControl spreadsheet, String name)
        {
            _description = name;
            _name = name;
            _spreadsheet = spreadsheet;
            _revitdoc = doc;
        }

        protected override void DoInternWork()
        {
            Wellalor.Tables.RevitAddin.Utils.RevitHelper.RunActionWithTransaction(() => {

                _spreadsheet.Document.Worksheets.Add(_name);
                bool result = _spreadsheet.ActiveWorksheet.CanAddTable();
            }, null, false);
        }
    }
}
