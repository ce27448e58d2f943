/*
 * At Revit startup, sets up the Tables add-in and adds its ribbon button, and at shutdown tears
 * that setup down. OnStartup hooks an assembly-resolve handler, stores the controlled application
 * in MyRegistry, makes sure GlobalSettings exists, loads configuration, enables TLS 1.2 and checks
 * the licence. It then creates or reuses the tab and panel and adds a button that runs
 * MainCommand, with MainCommandEnabler deciding when it is enabled. OnShutdown unhooks the
 * handler, marks the add-in as closing, closes any modeless window and checks the licence back in.
 * Any failure in either method is logged and returned as Result.Failed.
 */
using System;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using log4net;
using Wellalor.Tables.RevitAddin.Dialogs;
using Wellalor.Tables.Utils;
using Wellalor.Tables.RevitAddin.Utils;
using Wellalor.Tables.RevitAddin.My.Resources;
using Font = System.Drawing.Font;
using Wellalor.RevitUtilities;
using Wellalor.Tables.RevitAddin.Configuration;

namespace Wellalor.Tables.RevitAddin
{
    [Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual)]
    public class Application : IExternalApplication
    {
        static readonly ILog logger = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType);

        /// <summary>
        /// Set to true in OnShutdown before the modeless window is closed; public and static so it
        /// can be read without an Application instance.
        /// </summary>
        public static bool IsClosing = false;
        public Result OnStartup(UIControlledApplication application)
        {
            Result result;
            try
            {
                // Hooked before anything else so that later steps needing
                // System.Resources.Extensions can resolve it from the add-in folder.
                AppDomain.CurrentDomain.AssemblyResolve += new ResolveEventHandler(CurrentDomain_AssemblyResolve);

                // Save references for the later use. 
                MyRegistry.ControlledApplication = application.ControlledApplication;

                // Global Settings
                if (My.MySettings.Default.GlobalSettings == null)
                {
                    // No stored value yields null here, so a default object is created;
                    // MainCommand later reads CheckUpdateOnStartup and ModellessActive from it
                    // without a null check.
                    My.MySettings.Default.GlobalSettings = new Configuration.GlobalSettings();
                }

                // Init properties
                MyRegistry.InitConfiguration();

                // Fix notorious connection problem
                ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol | SecurityProtocolType.Tls12;
                // The result of this check is ignored, so startup goes on and adds the button
                // whatever the licence state.
                MyRegistry.GetLicenseManager().VerifyLicense(false, false, false, null);
                Customization.CheckVendorName();

                string sTabName = Customization.GetTabName();
                // Create tab
                try
                {
                    application.CreateRibbonTab(sTabName);
                }
                catch (Exception)
                {
                    // It's not possible to determine if the tab exists, so an exception is necessary.
                }

                string sPanelName = Customization.GetPanelName();
                // Reuses a panel whose name matches exactly (ordinal compare), so the tab never
                // gets a second panel with the same name.
                RibbonPanel ribbonPanel = application.GetRibbonPanels(sTabName).FirstOrDefault((RibbonPanel it) => string.CompareOrdinal(it.Name, sPanelName) == 0);
                if (ribbonPanel == null)
                {
                    ribbonPanel = application.CreateRibbonPanel(sTabName, sPanelName);
                }

                // Revit loads the command by its full type name from this assembly path when the
                // button is pressed.
                string assembly = Assembly.GetExecutingAssembly().Location;
                PushButton pushButton = ribbonPanel.AddItem(new PushButtonData("Tables", Resources.Application_R004, assembly, typeof(MainCommand).FullName)) as PushButton;
                pushButton.Enabled = true;
                pushButton.LargeImage = Helper.CreateBitmapSourceFromBitmap(Customization.GetButtonLargeImage());
                pushButton.Image = Helper.CreateBitmapSourceFromBitmap(Customization.GetButtonSmallImage());
                // Revit asks MainCommandEnabler whether the button is usable and greys it out when
                // the answer is false.
                pushButton.AvailabilityClassName = typeof(MainCommandEnabler).FullName;
                pushButton.ToolTip = "Spreadsheets inside Revit. And a lot more.";
                pushButton.SetContextualHelp(new ContextualHelp(ContextualHelpType.Url, "https://support.vendor.example/hc/en-us/categories/360001198418-Tables"));
                using (RevitMainForm form = new RevitMainForm(null))
                {
                }

                result = Result.Succeeded;
            }
            catch (Exception _Exception)
            {
                Exception exception = _Exception;
                Application.logger.Error("Failed to start up Tables", exception);
                // The message box shows resource text followed by the exception message; its
                // return value is not used.
                int num = (int)MessageBox.Show(Resources.Application_R006 + "\n\n" + Resources.Application_R007 + exception.Message, My.MyProject.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
                result = Result.Failed;
            }
            return result;
        }

        public Result OnShutdown(UIControlledApplication application)
        {
            Result result;
            try
            {
                // Removing a new delegate works because delegates compare equal when they have the
                // same target and method.
                AppDomain.CurrentDomain.AssemblyResolve -= new ResolveEventHandler(CurrentDomain_AssemblyResolve);
                IsClosing = true;
                if (MyRegistry.ApplicationWindow != null && !MyRegistry.ApplicationWindow.IsDisposed)
                {
                    MyRegistry.ApplicationWindow.Close();
                }
                result = Result.Succeeded;
            }
            catch (Exception _Exception)
            {
                Exception exception = _Exception;
                Application.logger.Error("Failed to shut down Tables", exception);
                result = Result.Failed;
            }
            finally
            {
                // In finally, so the licence is checked in even when closing the window throws.
                MyRegistry.GetLicenseManager().CheckinLicense(false);
            }
            return result;
        }
        private System.Reflection.Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            // Any other assembly name falls through to null, which lets the runtime carry on with
            // its normal failure.
            if (args.Name.Contains("System.Resources.Extensions"))
            {
                String afile = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "System.Resources.Extensions.dll");
                if (System.IO.File.Exists(afile))
                {
                    return System.Reflection.Assembly.LoadFrom(afile);
                }
            }
            return null;
        }
    }
}
