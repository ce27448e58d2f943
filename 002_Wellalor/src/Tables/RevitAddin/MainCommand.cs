/*
 * Runs when the Tables button is pressed and opens the main window for the active document. It
 * stores the UIApplication in MyRegistry, initialises it and verifies the licence interactively,
 * stopping with Failed if that check fails. Next it may check for updates, checks the Revit
 * language and loads configuration. Then it either shows one shared modeless window or a modal
 * dialog owned by the Revit window. Any exception is logged, shown in an error dialog and returned
 * as Failed.
 */
using System;
using System.Reflection;

using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using log4net;
using Wellalor.Tables.Utils;
using Wellalor.Tables.RevitAddin.Dialogs;
using Wellalor.Tables.RevitAddin.Utils;
using Wellalor.Tables.RevitAddin.My.Resources;
using Wellalor.Tables.Configuration;
using Wellalor.RevitUtilities;

namespace Wellalor.Tables.RevitAddin
{
    [Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual)]
    public class MainCommand : IExternalCommand
    {
        static readonly ILog logger = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        public Result Execute(ExternalCommandData commandData, ref string message, ElementSet elements)
        {
            Result result;
            try
            {
                MyRegistry.UIApplication = commandData.Application;
                MyRegistry.Initialize();
                // Unlike the silent check at startup, this call passes the Revit window, so it can
                // show UI owned by Revit.
                if (!MyRegistry.GetLicenseManager().VerifyLicense(true, false, true, MyRegistry.CurrentRevitWindow))
                {
                    result = Result.Failed;
                    return result;
                }
                // The non-short-circuit & evaluates both settings; the update check runs only when
                // the global setting is on and NoUpdateCheck is off.
                if (My.MySettings.Default.GlobalSettings.CheckUpdateOnStartup & !ApplicationSettings.Default.NoUpdateCheck)
                {
                    MyRegistry.GetLicenseManager().CheckUpdate();
                }

                UIUtils.ValidateCulture(commandData.Application.Application.Language);

                MyRegistry.LoadConfiguration();

                if (My.MySettings.Default.GlobalSettings.ModellessActive)
                {
                    // An open modeless window is brought to the front, so pressing the button
                    // again never opens a second one.
                    if ((MyRegistry.ApplicationWindow != null) && !MyRegistry.ApplicationWindow.IsDisposed)
                    {
                        MyRegistry.ApplicationWindow.Activate();
                        result = Result.Succeeded;
                        return result;

                    }
                    else
                    {
                        MyRegistry.ApplicationWindow = new RevitMainForm(commandData.Application.ActiveUIDocument);
                        // The helper is bound to the window before Show, and both stay in
                        // MyRegistry, where OnShutdown later closes the window.
                        MyRegistry.ModelessHelper = new ModelessHelper(MyRegistry.ApplicationWindow, false);
                        MyRegistry.ApplicationWindow.Show();
                        result = Result.Succeeded;
                        return result;
                    }
                }
                else
                {
                    // Modal path: ShowDialog blocks until the form closes, and using then disposes
                    // it.
                    using (RevitMainForm f = new RevitMainForm(commandData.Application.ActiveUIDocument))
                    {
                        f.ShowDialog(MyRegistry.CurrentRevitWindow);
                    }
                }

                result = Result.Succeeded;
            }
            catch (Exception e)
            {
                logger.Error("Failed to start the main command", e);
                // The original exception is kept as the inner exception, under a resource-text
                // message.
                Helper.ShowErrorDialog(new ApplicationException(Resources.MainCommand_R001 + "\n", e), MyRegistry.CurrentRevitWindow);
                result = Result.Failed;
            }

            return result;
        }

    }
}
