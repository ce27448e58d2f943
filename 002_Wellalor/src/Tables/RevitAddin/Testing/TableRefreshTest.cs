/*
 * Test job that refreshes a table's data inside a Revit transaction, then stores the span between
 * its last and first data row indices as the result.
 */
using Autodesk.Revit.DB;
using Wellalor.Tables.Data;
using System;

namespace Wellalor.Tables.RevitAddin.Testing
{
    public class TableRefreshTest : JobUnit
    {
        private Document _revitdoc;
        private Wellalor.Tables.Data.Table _table;

        public TableRefreshTest(Document doc, Wellalor.Tables.Data.Table table)
        {
            _description = String.Format("Refresh Table {0}", table.Name);
            _name = _description;
            _table = table;
            _revitdoc = doc;
        }

        protected override void DoInternWork()
        {
            Wellalor.Tables.RevitAddin.Utils.RevitHelper.RunActionWithTransaction(() => {
                _table.RefreshData(true);
            });
            // Evaluated after the refresh, so the span reflects the refreshed rows, e.g. 4 and 9
            // give 5.
            _result = _table.DataLastRowIndex - _table.DataFirstRowIndex;
        }
    }
}
