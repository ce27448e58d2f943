/*
 * Reads the UIApplication held in UIControlledApplication's non-public m_uiapplication field by
 * reflection; throws if that field is absent.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.UI;

namespace Wellalor.RevitUtilities.Extensions
{
    public static class UIControlledApplicationExtension
    {
        public static UIApplication GetUIApplication(this UIControlledApplication app)
        {
            return (UIApplication)app.GetType().GetField("m_uiapplication", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(app);
        }
    }
}
