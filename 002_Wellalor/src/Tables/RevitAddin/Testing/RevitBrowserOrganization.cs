/*
 * Writes the names of the project-browser folder items for the active view into one column,
 * starting at the selected cell and moving down a row per item. Only the Views organization type
 * is handled; any other type writes nothing.
 */
using Autodesk.Revit.DB;
using DevExpress.Spreadsheet;
using System.Windows.Forms;
using DX = DevExpress.Spreadsheet;

namespace Wellalor.Tables.RevitAddin.Testing
{
    static class RevitBrowserOrganization
    {
        public static void ListFolders(BrowserOrganizationType bot, Worksheet Worksheet, Document RevitDBDocument)
        {
            BrowserOrganization revitBrowserOrganization = null;
            switch (bot)
            {
                case BrowserOrganizationType.Views:
                    revitBrowserOrganization = BrowserOrganization.GetCurrentBrowserOrganizationForViews(RevitDBDocument);
                    // Folder items are asked for using the active view's element id under the
                    // current view organization.
                    var folderItems = revitBrowserOrganization.GetFolderItems(RevitDBDocument.ActiveView.Id);
                    string s;
                    // Column stays fixed while the row index advances, e.g. a selection at row 4
                    // with two items fills rows 4 and 5.
                    int startcolnum = Worksheet.SelectedCell.LeftColumnIndex;
                    int i = Worksheet.SelectedCell.TopRowIndex;
                    foreach(FolderItemInfo fii in folderItems)
                    {
                        s = fii.Name;
                        Worksheet[i, startcolnum].SetValue(s);
                        i++;
                    }
                    break;
            }
        }
    }
}
