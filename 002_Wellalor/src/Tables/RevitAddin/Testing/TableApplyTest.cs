/*
 * Test job that writes a table's data inside a Revit transaction, then stores the span between the
 * table's last and first data row indices as its result.
 */
using DevExpress.Spreadsheet;
using Wellalor.Tables.Data;
using Wellalor.Tables.Extensions;
using Wellalor.Tables.Utils;
using System;
using System.Windows.Forms;
using DX = DevExpress.Spreadsheet;
using Autodesk.Revit.DB;

namespace Wellalor.Tables.RevitAddin.Testing
{
    public class TableApplyTest : JobUnit
    {
        private Document _revitdoc;
        private Wellalor.Tables.Data.Table _table;

        public TableApplyTest(Document doc, Wellalor.Tables.Data.Table table)
        {
            // Reads table.Name here, so the table must already be set when the job is built.
            _description = String.Format("Apply Table {0}", table.Name);
            _name = _description;
            _table = table;
            _revitdoc = doc;
        }

        protected override void DoInternWork()
        {
            Wellalor.Tables.RevitAddin.Utils.RevitHelper.RunActionWithTransaction(() => {
                _table.WriteData();
            });
            // Computed after the transaction, from the indices as they stand after writing; first
            // row 3 and last row 10 give 7.
            _result = _table.DataLastRowIndex - _table.DataFirstRowIndex;
        }
    }
}
