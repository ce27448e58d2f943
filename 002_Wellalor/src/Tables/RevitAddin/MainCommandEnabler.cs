/*
 * Tells Revit whether the Tables button is enabled: only when a document is open and it is not a
 * family document.
 */
using System;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using log4net;
using Wellalor.Tables.Utils;

namespace Wellalor.Tables.RevitAddin
{
    public class MainCommandEnabler : IExternalCommandAvailability
    {
        public bool IsCommandAvailable(UIApplication applicationData, CategorySet selectedCategories)
        {
            bool result;
            try
            {
                bool flag = applicationData.ActiveUIDocument != null;
                if (flag)
                {
                    bool isFamilyDocument = applicationData.ActiveUIDocument.Document.IsFamilyDocument;
                    if (isFamilyDocument)
                    {
                        result = false;
                        return result;
                    }
                    result = true;
                    return result;
                }
                result = false;
            }
            catch (Exception ex)
            {
                // Any exception shows an error dialog with no owner window and disables the
                // button.
                Helper.ShowErrorDialog(ex, null);
                result = false;
            }
            return result;
        }
    }
}
