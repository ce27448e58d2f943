/*
 * Test job that reloads a table's data inside a Revit transaction, then stores the span between
 * its last and first data row indices as the result.
 */
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using System;

namespace Wellalor.Tables.RevitAddin.Testing
{
    public class TableLoadTest : JobUnit
    {
        private Document _revitdoc;
        private Wellalor.Tables.Data.Table _table;

        public TableLoadTest(Document doc, Wellalor.Tables.Data.Table table)
        {
            // Name and description are built from the same format and hold identical text.
            _name = String.Format("ReLoad Table {0}", table.Name);
            _description = String.Format("ReLoad Table {0}", table.Name);
            _table = table;
            _revitdoc = doc;
        }

        protected override void DoInternWork()
        {
            Wellalor.Tables.RevitAddin.Utils.RevitHelper.RunActionWithTransaction(() => {
                _table.LoadData(true, false);
            });
            // Read after LoadData, so it reflects the reloaded rows; indices 2 and 2 give 0.
            _result = _table.DataLastRowIndex - _table.DataFirstRowIndex;
        }
    }
}
